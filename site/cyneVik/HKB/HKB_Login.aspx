<%@ Page Language="C#" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>HKB Login</title></head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <hkb:HKB_Login_Control ID="HKB_Login" runat="server" />
</form>
</body>
</html>
