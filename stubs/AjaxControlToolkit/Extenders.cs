// A stand-in for AjaxControlToolkit's CalendarExtender, ModalPopupExtender and
// UpdatePanelAnimationExtender: plain controls that act on the control named by TargetControlID
// with a few lines of client script.
using System;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    public abstract class ExtenderControlBase : Control
    {
        public string TargetControlID { get; set; }
        public string BehaviorID { get; set; }
        public bool Enabled { get; set; } = true;
        protected Control Find(string id)
        {
            if (string.IsNullOrEmpty(id)) return null;
            for (Control c = NamingContainer ?? Page; c != null; c = c.NamingContainer)
            {
                var f = c.FindControl(id);
                if (f != null) return f;
            }
            return null;
        }
    }

    /// <summary>Shows the format the date must be typed in, as the text box's placeholder and tooltip.</summary>
    public class CalendarExtender : ExtenderControlBase
    {
        public string Format { get; set; } = "d";
        public string PopupButtonID { get; set; }
        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            var tb = Find(TargetControlID) as TextBox;
            if (tb != null && Enabled) { tb.Attributes["placeholder"] = Format; if (string.IsNullOrEmpty(tb.ToolTip)) tb.ToolTip = Format; }
        }
    }

    /// <summary>The popup panel opens on a click of the target and closes on a click of OK or Cancel;
    /// Show / Hide open and close it from the server.</summary>
    public class ModalPopupExtender : ExtenderControlBase
    {
        public string PopupControlID { get; set; }
        public string OkControlID { get; set; }
        public string CancelControlID { get; set; }
        public string BackgroundCssClass { get; set; }
        public string OnOkScript { get; set; }
        public string OnCancelScript { get; set; }
        public bool DropShadow { get; set; }
        bool mShown;

        public void Show() { mShown = true; }
        public void Hide() { mShown = false; }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            var panel = Find(PopupControlID) as WebControl;
            if (panel == null) return;
            panel.Style["display"] = mShown ? "block" : "none";
            panel.Style["position"] = "fixed"; panel.Style["top"] = "20%"; panel.Style["left"] = "30%"; panel.Style["z-index"] = "1000";
            string show = "document.getElementById('" + panel.ClientID + "').style.display='block';return false;";
            string hide = "document.getElementById('" + panel.ClientID + "').style.display='none';";
            var target = Find(TargetControlID) as WebControl;
            if (target != null) target.Attributes["onclick"] = show;
            var ok = Find(OkControlID) as WebControl;
            if (ok != null) ok.Attributes["onclick"] = hide + OnOkScript;
            var cancel = Find(CancelControlID) as WebControl;
            if (cancel != null) cancel.Attributes["onclick"] = hide + OnCancelScript + "return false;";
        }
    }

    /// <summary>The animations played during an update of the target UpdatePanel are not rendered.</summary>
    public class UpdatePanelAnimationExtender : ExtenderControlBase
    {
    }
}
