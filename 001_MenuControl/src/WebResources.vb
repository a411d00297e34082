' The scripts the menu controls hand to GetWebResourceUrl, served by WebResource.axd.
<Assembly: System.Web.UI.WebResource("MenuControl.hmc.js", "text/javascript")>
<Assembly: System.Web.UI.WebResource("MenuControl.jquery.hmc.js", "text/javascript")>
<Assembly: System.Web.UI.WebResource("MenuControl.vmc.js", "text/javascript")>
