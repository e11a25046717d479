' The client scripts of DigitalCtl, SmartLabel, GraphCtl and cMyGridView, served through WebResource.axd.
<Assembly: System.Web.UI.WebResource("WebClasses.DigitalCtl.js", "text/javascript")>
<Assembly: System.Web.UI.WebResource("WebClasses.SmartLabel.js", "text/javascript")>
<Assembly: System.Web.UI.WebResource("WebClasses.GraphCtl.js", "text/javascript")>
<Assembly: System.Web.UI.WebResource("MyASP.MyControl.HotGridView.js", "text/javascript")>
