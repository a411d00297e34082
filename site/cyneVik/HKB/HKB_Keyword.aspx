<%@ Page Language="C#" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>HKB Keyword</title></head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <hkb:HKB_Keyword_Report ID="HKB_Keyword" runat="server" />
</form>
</body>
</html>
