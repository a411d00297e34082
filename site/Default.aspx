<%@ Page Language="C#" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>MenuControl example</title></head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <mc:WebCustomControl1 ID="WebCustomControl1" runat="server" Text="Hello from WebCustomControl1" />
</form>
</body>
</html>
