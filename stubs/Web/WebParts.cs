// A stand-in for the Web Parts classes Mono's System.Web lacks (WebPartManager, WebPartZone,
// GenericWebPart, EditorZone, PropertyGridEditorPart, display modes, PersonalizationAdministration):
// parts added at run time are kept per user and page by the personalization provider, with the
// [Personalizable] properties of their controls, and come back on every request.
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Text;

namespace System.Web.UI.WebControls.WebParts
{
    /// <summary>
    /// Imitates the Web Parts classes. WebPartManager registers itself in Page.Items, finds zones
    /// by walking the page, and keeps parts in one ordered list, each mapped to its zone and given
    /// a Close button. It reloads parts at Init and saves them at PreRenderComplete as text through
    /// the personalization provider, keyed by page path and user name. Zones, editor zones and the
    /// property grid look the manager up from Page.Items when they render.
    /// </summary>
    public class WebPartDisplayMode
    {
        public string Name { get; private set; }
        public WebPartDisplayMode(string name) { Name = name; }
        public virtual bool IsEnabled(WebPartManager webPartManager)
        {
            if (Name == "Design") return webPartManager.Zones.Count > 0;
            if (Name == "Edit") return webPartManager.Page != null && FindAll<EditorZone>(webPartManager.Page).Any();
            return true;
        }
        internal static IEnumerable<T> FindAll<T>(Control c) where T : Control
        {
            foreach (Control ch in c.Controls)
            {
                if (ch is T) yield return (T)ch;
                // Zones sit in the page and its master, never in user controls or parts, and
                // walking a data-bound control would bind it early.
                else if (!(ch is DataBoundControl) && !(ch is WebPart) && (!(ch is UserControl) || ch is MasterPage))
                    foreach (var x in FindAll<T>(ch)) yield return x;
            }
        }
    }

    public class WebPartDisplayModeCollection : ReadOnlyCollectionBase
    {
        internal void Add(WebPartDisplayMode m) { InnerList.Add(m); }
        public WebPartDisplayMode this[int index] { get { return (WebPartDisplayMode)InnerList[index]; } }
        public WebPartDisplayMode this[string modeName] { get { return InnerList.Cast<WebPartDisplayMode>().FirstOrDefault(m => m.Name == modeName); } }
    }

    public class WebPartCollection : ReadOnlyCollectionBase
    {
        public WebPartCollection(IEnumerable<WebPart> parts) { foreach (var p in parts) InnerList.Add(p); }
        public WebPart this[int index] { get { return (WebPart)InnerList[index]; } }
    }

    public class WebPartConnectionsCancelEventArgs : CancelEventArgs { }
    public delegate void WebPartConnectionsCancelEventHandler(object sender, WebPartConnectionsCancelEventArgs e);

    /// <summary>Wraps a plain control (a user control) as a web part; the control is Controls(0).</summary>
    public class GenericWebPart : WebPart
    {
        internal string ControlPath;
        internal WebPartManager Manager;
        public Control ChildControl { get; private set; }
        public WebPartZone Zone { get { return Manager == null ? null : Manager.ZoneOf(this); } }
        // Mono's Part keeps Controls in a collection of its own, outside the page's control tree
        // (no Init / Load / PreRender for the children): the part uses Control's own collection.
        static readonly Func<Control, ControlCollection> TreeControls = MakeTreeControls();
        static Func<Control, ControlCollection> MakeTreeControls()
        {
            var dm = new System.Reflection.Emit.DynamicMethod("TreeControls", typeof(ControlCollection), new[] { typeof(Control) }, typeof(GenericWebPart), true);
            var il = dm.GetILGenerator();
            il.Emit(System.Reflection.Emit.OpCodes.Ldarg_0);
            il.Emit(System.Reflection.Emit.OpCodes.Call, typeof(Control).GetProperty("Controls").GetGetMethod());
            il.Emit(System.Reflection.Emit.OpCodes.Ret);
            return (Func<Control, ControlCollection>)dm.CreateDelegate(typeof(Func<Control, ControlCollection>));
        }
        public override ControlCollection Controls { get { return TreeControls(this); } }
        protected internal GenericWebPart(Control control)
        {
            ChildControl = control;
            ID = "gwp" + control.ID;
            var uc = control as UserControl;
            if (uc != null) ControlPath = uc.AppRelativeVirtualPath;
            Controls.Add(control);
            var iwp = control as IWebPart;
            if (iwp != null && !string.IsNullOrEmpty(iwp.Title)) Title = iwp.Title;
        }
    }

    public class WebPartManager : Control
    {
        readonly List<WebPart> mParts = new List<WebPart>();
        readonly Dictionary<WebPart, WebPartZone> mZoneOf = new Dictionary<WebPart, WebPartZone>();
        readonly WebPartDisplayModeCollection mModes = new WebPartDisplayModeCollection();
        WebPartDisplayMode mMode;
        bool mLoading;

        public static readonly WebPartDisplayMode BrowseDisplayMode = new WebPartDisplayMode("Browse");
        public static readonly WebPartDisplayMode DesignDisplayMode = new WebPartDisplayMode("Design");
        public static readonly WebPartDisplayMode EditDisplayMode = new WebPartDisplayMode("Edit");

        public event EventHandler ConnectionsActivating;
        public event WebPartCancelEventHandler WebPartClosing;
        /// <summary>
        /// Declared but never raised in this stub, unlike ASP.NET, which raises it before it
        /// connects two parts.
        /// </summary>
        public event WebPartConnectionsCancelEventHandler WebPartsConnecting;

        public WebPartManager()
        {
            mModes.Add(BrowseDisplayMode); mModes.Add(DesignDisplayMode); mModes.Add(EditDisplayMode);
            mMode = BrowseDisplayMode;
        }

        public static WebPartManager GetCurrentWebPartManager(Page page)
        {
            return page.Items[typeof(WebPartManager)] as WebPartManager;
        }

        public WebPartDisplayModeCollection SupportedDisplayModes { get { return mModes; } }
        public WebPartDisplayMode DisplayMode
        {
            get { return mMode; }
            // This stub takes any mode, even one not in SupportedDisplayModes or not enabled, and
            // only stores its name in the session. ASP.NET's setter throws for an unsupported or
            // disabled mode and raises the DisplayModeChanging and DisplayModeChanged events,
            // which this stub does not.
            set { mMode = value; if (Page != null) Page.Session["WebPartsMode" + Page.AppRelativeVirtualPath] = value.Name; }
        }
        public WebPartCollection WebParts { get { return new WebPartCollection(mParts); } }
        internal List<WebPartZone> Zones { get { return Page == null ? new List<WebPartZone>() : WebPartDisplayMode.FindAll<WebPartZone>(Page).ToList(); } }
        internal IEnumerable<WebPart> PartsIn(WebPartZone zone) { return mParts.Where(p => mZoneOf[p] == zone); }
        internal WebPartZone ZoneOf(WebPart wp) { WebPartZone z; return mZoneOf.TryGetValue(wp, out z) ? z : null; }

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            Page.Items[typeof(WebPartManager)] = this;
            LoadParts();
            Page.PreRenderComplete += (s, a) => SaveParts();
            if (ConnectionsActivating != null) Page.Load += (s, a) => ConnectionsActivating(this, EventArgs.Empty);
        }

        public GenericWebPart CreateWebPart(Control control) { return new GenericWebPart(control) { Manager = this }; }

        public WebPart AddWebPart(WebPart webPart, WebPartZone zone, int zoneIndex)
        {
            mParts.Insert(Math.Min(IndexAt(zone, zoneIndex), mParts.Count), webPart);
            mZoneOf[webPart] = zone;
            zone.PartsHolder.Controls.Add(webPart);
            // The close button follows the part's own control (Controls(0)) from the moment the part
            // is added, so each request rebuilds the same tree and its view state and Click line up.
            var close = new LinkButton { ID = "close", Text = "Close", CausesValidation = false };
            close.Click += (s, a) => CloseWebPart(webPart);
            webPart.Controls.Add(close);
            Renumber();
            return webPart;
        }

        // WebPart.ZoneIndex reads a field that only the manager sets (SetZoneIndex).
        static readonly MethodInfo SetZoneIndex = typeof(WebPart).GetMethod("SetZoneIndex", BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);
        void Renumber()
        {
            foreach (var z in mZoneOf.Values.Distinct().ToList())
            {
                int i = 0;
                foreach (var p in PartsIn(z).ToList()) SetZoneIndex.Invoke(p, new object[] { i++ });
            }
        }

        public void MoveWebPart(WebPart webPart, WebPartZone zone, int zoneIndex)
        {
            mParts.Remove(webPart);
            mParts.Insert(Math.Min(IndexAt(zone, zoneIndex), mParts.Count), webPart);
            mZoneOf[webPart] = zone;
            Renumber();
        }

        public void DeleteWebPart(WebPart webPart)
        {
            mParts.Remove(webPart);
            mZoneOf.Remove(webPart);
            if (webPart.Parent != null) webPart.Parent.Controls.Remove(webPart);
            Renumber();
        }

        /// <summary>Asks the page (WebPartClosing) and, unless it cancels, takes the part off the page.</summary>
        public void CloseWebPart(WebPart webPart)
        {
            var args = new WebPartCancelEventArgs(webPart);
            if (WebPartClosing != null) WebPartClosing(this, args);
            // Closing deletes the part here, so it is gone from the saved state. In ASP.NET a
            // closed part only stops rendering and stays in the page catalog, where it can be
            // opened again.
            if (!args.Cancel && mParts.Contains(webPart)) DeleteWebPart(webPart);
        }

        int IndexAt(WebPartZone zone, int zoneIndex)
        {
            var inZone = PartsIn(zone).ToList();
            if (zoneIndex < inZone.Count) return mParts.IndexOf(inZone[zoneIndex]);
            return inZone.Count == 0 ? mParts.Count : mParts.IndexOf(inZone[inZone.Count - 1]) + 1;
        }

        string UserName { get { return Context.User != null && Context.User.Identity.IsAuthenticated ? Context.User.Identity.Name : ""; } }

        // One line per part: control path, control ID, title, zone ID, then name=value of each
        // [Personalizable] property of the control; fields are URL-encoded and tab-separated.
        void LoadParts()
        {
            var mode = Page.Session == null ? null : Page.Session["WebPartsMode" + Page.AppRelativeVirtualPath] as string;
            if (mode != null && mModes[mode] != null) mMode = mModes[mode];
            string state = PersonalizationAdministration.Provider.LoadState(Page.AppRelativeVirtualPath, UserName);
            if (string.IsNullOrEmpty(state)) return;
            mLoading = true;
            foreach (var line in state.Split('\n'))
            {
                var f = line.Split('\t').Select(HttpUtility.UrlDecode).ToArray();
                if (f.Length < 4) continue;
                var zone = Zones.FirstOrDefault(z => z.ID == f[3]);
                if (zone == null) continue;
                var c = Page.LoadControl(f[0]);
                c.ID = f[1];
                for (int i = 4; i < f.Length; i++)
                {
                    int eq = f[i].IndexOf('=');
                    var p = c.GetType().GetProperty(f[i].Substring(0, eq), BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly)
                            ?? c.GetType().GetProperty(f[i].Substring(0, eq));
                    if (p != null && p.CanWrite)
                        p.SetValue(c, TypeDescriptor.GetConverter(p.PropertyType).ConvertFromInvariantString(f[i].Substring(eq + 1)), null);
                }
                var wp = AddWebPart(CreateWebPart(c), zone, int.MaxValue);
                wp.Title = f[2];
            }
            mLoading = false;
        }

        void SaveParts()
        {
            var sb = new StringBuilder();
            foreach (var wp in mParts.OfType<GenericWebPart>())
            {
                if (wp.ControlPath == null) continue;
                var f = new List<string> { wp.ControlPath, wp.ChildControl.ID, wp.Title, mZoneOf[wp].ID };
                foreach (var p in wp.ChildControl.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
                {
                    if (!p.IsDefined(typeof(PersonalizableAttribute), true) || !p.CanRead || !p.CanWrite) continue;
                    object v;
                    try { v = p.GetValue(wp.ChildControl, null); } catch { continue; }
                    if (v != null) f.Add(p.Name + "=" + TypeDescriptor.GetConverter(p.PropertyType).ConvertToInvariantString(v));
                }
                sb.Append(string.Join("\t", f.Select(HttpUtility.UrlEncode))).Append('\n');
            }
            PersonalizationAdministration.Provider.SaveState(Page.AppRelativeVirtualPath, UserName, sb.ToString());
        }
    }

    /// <summary>A zone: a title bar with a Close button over each part in it.</summary>
    public class WebPartZone : WebControl, INamingContainer
    {
        internal readonly Panel PartsHolder = new Panel { ID = "parts" };
        public WebPartZone() { Controls.Add(PartsHolder); }
        public string HeaderText { get; set; }
        public WebPartCollection WebParts
        {
            get { var m = WebPartManager.GetCurrentWebPartManager(Page); return new WebPartCollection(m == null ? Enumerable.Empty<WebPart>() : m.PartsIn(this)); }
        }
        protected override void RenderContents(HtmlTextWriter writer)
        {
            if (!string.IsNullOrEmpty(HeaderText) && WebPartManager.GetCurrentWebPartManager(Page)?.DisplayMode.Name == "Design")
                writer.Write("<div class=\"zoneHeader\">" + HttpUtility.HtmlEncode(HeaderText) + "</div>");
            foreach (WebPart wp in WebParts)
            {
                writer.Write("<div class=\"webPart\" id=\"" + wp.ClientID + "\"><div class=\"webPartTitle\">" + HttpUtility.HtmlEncode(wp.Title) + " ");
                var close = wp.Controls.Cast<Control>().First(c => c.ID == "close");
                close.RenderControl(writer);
                writer.Write("</div>");
                foreach (Control c in wp.Controls) if (c != close) c.RenderControl(writer);
                writer.Write("</div>");
            }
        }
    }

    /// <summary>Shown only in the Edit display mode, with the editor parts declared in it.</summary>
    public class EditorZone : Panel
    {
        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            var m = WebPartManager.GetCurrentWebPartManager(Page);
            Visible = m != null && m.DisplayMode.Name == "Edit";
        }
    }

    /// <summary>Lists the [WebBrowsable] properties of each part's control.</summary>
    public sealed class PropertyGridEditorPart : EditorPart
    {
        /// <summary>
        /// Nothing is applied or synced in this stub, because the part only renders values as text.
        /// ASP.NET's PropertyGridEditorPart writes the edited values back to the part's
        /// WebBrowsable properties and reports whether that succeeded.
        /// </summary>
        public override bool ApplyChanges() { return true; }
        public override void SyncChanges() { }
        protected override void RenderContents(HtmlTextWriter writer)
        {
            var m = WebPartManager.GetCurrentWebPartManager(Page);
            if (m == null) return;
            foreach (var wp in m.WebParts.OfType<GenericWebPart>())
                foreach (var p in wp.ChildControl.GetType().GetProperties().Where(x => x.IsDefined(typeof(WebBrowsableAttribute), true)))
                    writer.Write(HttpUtility.HtmlEncode(wp.Title + " " + p.Name + ": " + p.GetValue(wp.ChildControl, null)) + "<br/>");
        }
    }
}
