<%@ Page Language="C#" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>HKB Dashboard</title></head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <hkb:HKB_Dashboard_Control ID="HKB_Dashboard" runat="server" />
</form>
</body>
</html>
