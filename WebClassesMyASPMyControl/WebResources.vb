' The client scripts of DigitalCtl, SmartLabel and GraphCtl, served through WebResource.axd.
<Assembly: System.Web.UI.WebResource("WebClasses.DigitalCtl.js", "text/javascript")>
<Assembly: System.Web.UI.WebResource("WebClasses.SmartLabel.js", "text/javascript")>
<Assembly: System.Web.UI.WebResource("WebClasses.GraphCtl.js", "text/javascript")>
