<%@ Page Language="C#" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>A site page</title></head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <p>A page of the site, recorded by HKB_Capture_Control.</p>
  <hkb:HKB_Capture_Control ID="HKB_Capture" runat="server" HKB_ShowCaptureProgram="True" Page_Theme="Gold" Powered_By="cyneVik" />
</form>
</body>
</html>
