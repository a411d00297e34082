<%@ Page Language="C#" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>HKB Landing</title></head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <hkb:HKB_Landing_Report ID="HKB_Landing" runat="server" />
</form>
</body>
</html>
