<%@ Page Language="C#" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>HKB Crawler</title></head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <hkb:HKB_Crawler_Report ID="HKB_Crawler" runat="server" />
</form>
</body>
</html>
