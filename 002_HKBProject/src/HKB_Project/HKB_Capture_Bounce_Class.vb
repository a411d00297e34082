Namespace HKB_Project
''' <summary>
''' Follows one visitor's landing page for the bounce rate in BounceRate.xml, through the cookies
''' hkb_brlp (the page the visitor landed on from another site) and hkb_brdone (True once the
''' visitor has gone on to a second page, so that landing is no longer a bounce).
''' </summary>
Public Class HKB_Capture_Bounce_Class

    ''' <summary>
    ''' p_Domain_Name is the referring host ("nothing" without a referrer); p_Page_Url is this
    ''' page. A referrer from another host registers a landing, counted as a bounce until the same
    ''' visitor views another page, which takes the bounce off the landing page and counts a view.
    ''' </summary>
    Public Sub Capture_BounceRate(ByVal p_Domain_Name As String, ByVal p_Page_Url As String)
        Dim context As HttpContext = HttpContext.Current
        Dim ownHost As String = context.Request.Url.Host.ToLower

        If p_Domain_Name <> "nothing" AndAlso p_Domain_Name <> ownHost Then
            Dim landing As New HKB_Capture_Bounce_Update_RegisterLanding_Proc
            landing.Update_BounceCounter_RegisterLanding(p_Page_Url)
            context.Response.Cookies.Add(New HttpCookie("hkb_brlp", p_Page_Url) With {.Expires = DateTime.Now.AddDays(1.0#)})
            context.Response.Cookies.Add(New HttpCookie("hkb_brdone", CStr(False)) With {.Expires = DateTime.Now.AddDays(1.0#)})
            Return
        End If

        Dim landingPage As HttpCookie = context.Request.Cookies("hkb_brlp")
        Dim done As HttpCookie = context.Request.Cookies("hkb_brdone")
        If landingPage IsNot Nothing AndAlso (done Is Nothing OrElse done.Value <> CStr(True)) Then
            Dim notBounced As New HKB_Capture_Bounce_Update_RegisterBounce_Proc
            notBounced.Update_BounceCounter_RegisterBounce(landingPage.Value)
            context.Response.Cookies.Add(New HttpCookie("hkb_brdone", CStr(True)) With {.Expires = DateTime.Now.AddDays(1.0#)})
        End If

        Dim pageView As New HKB_Capture_Bounce_Update_PageView_Proc
        pageView.update_BounceCounter_PageView(p_Page_Url)
    End Sub

End Class
End Namespace
