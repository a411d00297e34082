Imports System.Text.RegularExpressions

''' <summary>
''' xUnit builds a new instance for each test but shares one SiteHost, so every test reads the same
''' served page.
''' </summary>
Public Class MenuControlTests
    Implements IClassFixture(Of SiteHost)

    Private ReadOnly site As SiteHost
    Private ReadOnly html As String

    Public Sub New(site As SiteHost)
        Me.site = site
        ' Decoding turns entities back into characters, so the asserted handler calls with single
        ' quotes match the markup literally.
        html = Net.WebUtility.HtmlDecode(site.GetText("Default.aspx"))
    End Sub

    ''' <summary>The text of the WebResource.axd script on the example page that defines the function.</summary>
    Private Function ServedScriptDefining(functionName As String) As String
        For Each m As Match In Regex.Matches(html, "src=""/(WebResource\.axd[^""]+)""")
            Dim script As String = site.GetText(m.Groups(1).Value)
            If script.Contains("function " & functionName & "(") Then Return script
        Next
        ' When no script defines the function, the empty result makes every later Contains on it
        ' fail.
        Return ""
    End Function

    <Fact>
    Public Sub ExamplePageShowsWebCustomControl1Text()
        Assert.Contains("<span id=""WebCustomControl1"">Hello from WebCustomControl1</span>", html)
    End Sub

    <Fact>
    Public Sub HmcItemOpensItsGroupPanelThroughHmcJs()
        Assert.Contains(">Home</span></a>", html)
        ' The handlers name both the item element and its group panel, which is how the script
        ' finds the panel to open and close.
        Assert.Contains("onmouseover=""hmcShowGroupPanel('hmc1_hmc1I0', 'hmc1_hmcG0'", html)
        Assert.Contains("onmouseout=""hmcHideGroupPanel('hmc1_hmc1I0', 'hmc1_hmcG0'", html)
        ' The panel starts hidden with display:none and a fixed 48 by 140 pixel box.
        Assert.Matches("<div id=""hmc1_hmcG0""[^>]*height:48px;width:140px;[^>]*display:none", html)
        Assert.Contains(">News</span>", html)
        Dim script As String = ServedScriptDefining("hmcShowGroupPanel")
        For Each f As String In {"hmcHideGroupPanel", "hmcChangeColors", "hmcRestoreColors"}
            Assert.Contains("function " & f & "(", script)
        Next
    End Sub

    <Fact>
    Public Sub Hmc142ItemsOfEachButtonStyleUseJqueryHmcJs()
        ' The jQuery variants take a third argument of 24 that the plain hmc calls above do not
        ' pass.
        Assert.Contains("onmouseover=""hmc_Show_GroupPanel_JQuery('hmc142_hmcI0', 'hmc142_hmcG0', 24);""", html)
        Assert.Contains("onmouseout=""hmc_Hide_GroupPanel_JQuery('hmc142_hmcI0', 'hmc142_hmcG0', 24);""", html)
        Assert.Contains("hmc_ChangeColors_JQuery('hmc142_hmcI1', '#000000', '#ffcc00');", html)
        ' JavaScript names are case-sensitive, so this restore name is matched with its lower-case
        ' "query" both here and in the script list below.
        Assert.Contains("hmc_RestoreColors_Jquery('hmc142_hmcI1', '#ffffff', '#663366');", html)
        Assert.Contains("alt=""Image""", html)
        Assert.Contains("onmouseover=""hmc_SwapImage_JQuery('hmc142_hmcROI3', '/images/menu_over.png');""", html)
        Assert.Matches("<div class=""_groupPanel"" id=""hmc142_hmcG0""[^>]*display:none", html)
        Dim script As String = ServedScriptDefining("hmc_Show_GroupPanel_JQuery")
        For Each f As String In {"hmc_Hide_GroupPanel_JQuery", "hmc_ChangeColors_JQuery", "hmc_RestoreColors_Jquery", "hmc_SwapImage_JQuery", "hmc_RestoreImage_JQuery"}
            Assert.Contains("function " & f & "(", script)
        Next
        ' The jQuery handlers need jQuery itself, so the test checks both the page's reference and
        ' the served file.
        Assert.Contains("src=""Scripts/jquery-1.8.2.js""", html)
        Assert.Contains("jQuery JavaScript Library v1.8.2", site.GetText("Scripts/jquery-1.8.2.js"))
    End Sub

    <Fact>
    Public Sub VmcItemOpensItsFlyoutThroughVmcJs()
        Assert.Contains(">Products</a>", html)
        Assert.Contains("onmouseover=""vmcShowGroupPanel('vmc1_vmc1I0', 'vmc1_vmc1G0', '#000000', '#ccffcc', '138', 0, 0);", html)
        ' vmc panels are hidden with visibility:hidden, unlike the hmc panels' display:none.
        Assert.Matches("<div id=""vmc1_vmc1G0""[^>]*visibility:hidden", html)
        Assert.Contains(">Tools</span>", html)
        Dim script As String = ServedScriptDefining("vmcShowGroupPanel")
        For Each f As String In {"vmcHideGroupPanel", "vmcChangeColors", "vmcRestoreColors", "vmcSwapImage", "vmcRestoreImage"}
            Assert.Contains("function " & f & "(", script)
        Next
    End Sub

    <Fact>
    Public Sub Vmc142ItemsOfEachButtonStyleUseVmcJs()
        Assert.Contains("onmouseover=""vmcShowGroupPanel('vmc142_vmcI0', 'vmc142_vmcG0', 24);""", html)
        Assert.Contains("onmouseover=""vmcChangeColors('vmc142_vmcI1', '#000000', '#ccccff');""", html)
        Assert.Contains("alt=""Image""", html)
        Assert.Contains("onmouseover=""vmcSwapImage('vmc142_vmcROI3', '/images/menu_over.png');""", html)
        Assert.Matches("<div id=""vmc142_vmcG0""[^>]*visibility:hidden", html)
        Assert.Contains(">Sub</span>", html)
        ' The lookup is by the image function and the check is for the panel function, so both
        ' must live in one served script.
        Assert.Contains("function vmcShowGroupPanel(", ServedScriptDefining("vmcSwapImage"))
    End Sub

    <Fact>
    Public Sub ItemTargetAndAlignmentReachTheMarkup()
        ' hmc: Home is _top and centred, About has no target and no alignment (left).
        Assert.Matches("id=""hmc1_hmcI0""[^>]*text-align:center;", html)
        Assert.Matches("id=""hmc1_hmc1I0""[^>]*href=""Default.aspx"" target=""_top""", html)
        Assert.Matches("id=""hmc1_hmcI1""[^>]*text-align:left;", html)
        ' hmc_MenuControl_142: _blank; a group link with no target opens in _self.
        Assert.Matches("id=""hmc142_hmcI0""[^>]*target=""_blank""", html)
        ' The group item's link, hmc142_hmcG0MI0, is expected to carry _self.
        Assert.Matches("id=""hmc142_hmcG0MI0""[^>]*target=""_self""", html)
    End Sub
End Class
