<%@ Page Language="C#" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>MenuControl example</title>
<script type="text/javascript" src="Scripts/jquery-1.8.2.js"></script>
</head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <mc:WebCustomControl1 ID="WebCustomControl1" runat="server" Text="Hello from WebCustomControl1" />

  <h3>hmc</h3>
  <mc:hmc ID="hmc1" runat="server" BackColor="#336699" Width="400px" Height="24px">
    <mc:hmc_MenuItems Name="Home" Value="Home" MenuItem_IsHyperLink="true" MenuItem_Url="~/Default.aspx" MenuItem_URL_Target="_top"
        MenuItem_FontColor="#ffffff" MenuItem_BackgroundColor="#336699" MenuItem_RollOver_FontColor="#000000" MenuItem_RollOver_BackgroundColor="#99ccff"
        MenuItem_ItemWidth="100" MenuItem_ItemHeight="24" MenuItem_Text_Alignment="Center" Group_PanelWidth="140" Group_PanelHeight="48">
      <Horizontal_GroupItems>
        <mc:GroupMenuItems Name="News" Value="News" Group_IsHyperLink="true" Group_Url="~/Default.aspx?p=news" Group_FontColor="#000000" Group_BackgroundColor="#ffffff"
            Group_RollOver_FontColor="#ffffff" Group_RollOver_BackgroundColor="#336699" Group_ItemWidth="140" Group_ItemHeight="24" />
        <mc:GroupMenuItems Name="Events" Value="Events" Group_IsHyperLink="true" Group_Url="~/Default.aspx?p=events" Group_FontColor="#000000" Group_BackgroundColor="#ffffff"
            Group_RollOver_FontColor="#ffffff" Group_RollOver_BackgroundColor="#336699" Group_ItemWidth="140" Group_ItemHeight="24" />
      </Horizontal_GroupItems>
    </mc:hmc_MenuItems>
    <mc:hmc_MenuItems Name="About" Value="About" MenuItem_FontColor="#ffffff" MenuItem_BackgroundColor="#336699" MenuItem_ItemWidth="100" MenuItem_ItemHeight="24"
        Group_PanelWidth="140" Group_PanelHeight="24">
      <Horizontal_GroupItems>
        <mc:GroupMenuItems Name="Contact" Value="Contact" Group_IsHyperLink="true" Group_Url="~/Default.aspx?p=contact" Group_ItemWidth="140" Group_ItemHeight="24" />
      </Horizontal_GroupItems>
    </mc:hmc_MenuItems>
  </mc:hmc>

  <h3>hmc_MenuControl_142</h3>
  <mc:hmc_MenuControl_142 ID="hmc142" runat="server" BackColor="#663366" Width="480px" Height="24px">
    <mc:hmc_MenuItems Name="Text" Value="Text" ButtonStyle="TextButton" MenuItem_IsHyperLink="true" MenuItem_Url="~/Default.aspx" MenuItem_URL_Target="_blank"
        MenuItem_FontColor="#ffffff" MenuItem_BackgroundColor="#663366" MenuItem_ItemWidth="120" MenuItem_ItemHeight="24" Group_PanelWidth="140" Group_PanelHeight="24">
      <Horizontal_GroupItems>
        <mc:GroupMenuItems Name="Sub" Value="Sub" Group_IsHyperLink="true" Group_Url="~/Default.aspx?p=sub" Group_FontColor="#000000" Group_BackgroundColor="#ffffff"
            Group_RollOver_FontColor="#ffffff" Group_RollOver_BackgroundColor="#663366" Group_ItemWidth="140" Group_ItemHeight="24" />
      </Horizontal_GroupItems>
    </mc:hmc_MenuItems>
    <mc:hmc_MenuItems Name="RollOver" Value="RollOver" ButtonStyle="TextButton_RollOver" MenuItem_IsHyperLink="true" MenuItem_Url="~/Default.aspx?p=rollover" MenuItem_FontColor="#ffffff" MenuItem_BackgroundColor="#663366"
        MenuItem_RollOver_FontColor="#000000" MenuItem_RollOver_BackgroundColor="#ffcc00" MenuItem_ItemWidth="120" MenuItem_ItemHeight="24" Group_PanelWidth="140" Group_PanelHeight="24">
      <Horizontal_GroupItems>
        <mc:GroupMenuItems Name="More" Value="More" Group_IsHyperLink="true" Group_Url="~/Default.aspx?p=more" Group_ItemWidth="140" Group_ItemHeight="24" />
      </Horizontal_GroupItems>
    </mc:hmc_MenuItems>
    <mc:hmc_MenuItems Name="Image" Value="Image" ButtonStyle="ImageButton" MenuItem_IsHyperLink="true" MenuItem_Url="~/Default.aspx?p=image" MenuItem_Image_Url="~/images/menu.png" MenuItem_ItemWidth="120" MenuItem_ItemHeight="24" />
    <mc:hmc_MenuItems Name="RollOverImage" Value="RollOverImage" ButtonStyle="RollOver_ImageButton" MenuItem_IsHyperLink="true" MenuItem_Url="~/Default.aspx?p=rolloverimage" MenuItem_Image_Url="~/images/menu.png"
        MenuItem_RollOver_ImageUrl="~/images/menu_over.png" MenuItem_ItemWidth="120" MenuItem_ItemHeight="24" />
  </mc:hmc_MenuControl_142>

  <h3>vmc</h3>
  <mc:vmc ID="vmc1" runat="server" BackColor="#336633" Width="140px">
    <mc:MenuItems Name="Products" Value="Products" MenuItem_IsHyperLink="true" MenuItem_Url="~/Default.aspx?p=products" MenuItem_URL_Target="_self"
        MenuItem_FontColor="#ffffff" MenuItem_BackgroundColor="#336633" MenuItem_RollOver_FontColor="#000000" MenuItem_RollOver_BackgroundColor="#ccffcc"
        MenuItem_ItemWidth="140" MenuItem_ItemHeight="24" Group_PanelWidth="140" Group_PanelHeight="24">
      <GroupItems>
        <mc:GroupMenuItems Name="Tools" Value="Tools" Group_IsHyperLink="true" Group_Url="~/Default.aspx?p=tools" Group_ItemWidth="140" Group_ItemHeight="24" />
      </GroupItems>
    </mc:MenuItems>
    <mc:MenuItems Name="Support" Value="Support" MenuItem_FontColor="#ffffff" MenuItem_BackgroundColor="#336633" MenuItem_ItemWidth="140" MenuItem_ItemHeight="24"
        Group_PanelWidth="140" Group_PanelHeight="24">
      <GroupItems>
        <mc:GroupMenuItems Name="Help" Value="Help" Group_IsHyperLink="true" Group_Url="~/Default.aspx?p=help" Group_ItemWidth="140" Group_ItemHeight="24" />
      </GroupItems>
    </mc:MenuItems>
  </mc:vmc>

  <h3>vmc_MenuControl_142</h3>
  <mc:vmc_MenuControl_142 ID="vmc142" runat="server" BackColor="#333366" Width="140px" Height="24px">
    <mc:MenuItems Name="Text" Value="Text" ButtonStyle="TextButton" MenuItem_IsHyperLink="true" MenuItem_Url="~/Default.aspx" MenuItem_FontColor="#ffffff"
        MenuItem_BackgroundColor="#333366" MenuItem_ItemWidth="140" MenuItem_ItemHeight="24" Group_PanelWidth="140" Group_PanelHeight="24">
      <GroupItems>
        <mc:GroupMenuItems Name="Sub" Value="Sub" Group_IsHyperLink="true" Group_Url="~/Default.aspx?p=vsub" Group_ItemWidth="140" Group_ItemHeight="24" />
      </GroupItems>
    </mc:MenuItems>
    <mc:MenuItems Name="RollOver" Value="RollOver" ButtonStyle="TextButton_RollOver" MenuItem_IsHyperLink="true" MenuItem_Url="~/Default.aspx?p=rollover" MenuItem_FontColor="#ffffff" MenuItem_BackgroundColor="#333366"
        MenuItem_RollOver_FontColor="#000000" MenuItem_RollOver_BackgroundColor="#ccccff" MenuItem_ItemWidth="140" MenuItem_ItemHeight="24" />
    <mc:MenuItems Name="Image" Value="Image" ButtonStyle="ImageButton" MenuItem_IsHyperLink="true" MenuItem_Url="~/Default.aspx?p=image" MenuItem_Image_Url="~/images/menu.png" MenuItem_ItemWidth="140" MenuItem_ItemHeight="24" />
    <mc:MenuItems Name="RollOverImage" Value="RollOverImage" ButtonStyle="RollOver_ImageButton" MenuItem_IsHyperLink="true" MenuItem_Url="~/Default.aspx?p=rolloverimage" MenuItem_Image_Url="~/images/menu.png"
        MenuItem_RollOver_ImageUrl="~/images/menu_over.png" MenuItem_ItemWidth="140" MenuItem_ItemHeight="24" />
  </mc:vmc_MenuControl_142>
</form>
</body>
</html>
