' ***********************************************************
'
' Crawler_Test - Test for valid HKB Crawler
'
' ***********************************************************

Namespace HKB_Project
Public Class Crawler_Test

    ' Valid_CrawlerS controls what characters can be in your 
    ' credential. You can add or remove characters to alter 
    ' what characters can be in a credential.

    Private Const VALID_CRAWLERS As String = _
        "0123456789" & _
        "ABCDEFGHJKLMNPQRSTUVWXYZ"

    ' The default format for the crawler.

    Private Const DEFAULT_FORMAT = "&&&&-&&&&-&&&&-&&&&"

    Public Function TestCrawler(
            ByVal CrawlerName As String,
            ByVal DomainName As String,
            Optional ByVal sFormat As String = DEFAULT_FORMAT,
            Optional ByVal ValidCharacters As String = VALID_CRAWLERS) As String

        ' This function scrambles the input parameters
        ' (the customer's crawler and domain name) to
        ' generate the crawler.

        Dim x As Integer
        Dim I_CrawlerCharacter As Integer
        Dim I_DomainChar As String
        Dim S_CrawlerChar As String
        Dim S_ScrambledCrawler As String
        Dim LocalFormat As String

        ' Validate domain name

        If Len(DomainName) = 0 Then
            TestCrawler = "Invalid Domain Name"
            Exit Function
        End If

        '        
        ' Always work with lowercase 
        ' Otherwise, "Bob" and "bob" are different!
        '

        LocalFormat = DomainName.ToLower().Trim()

        For x = 1 To CountAmpersands(sFormat)

            ' Get a single character from both the 
            ' crawler and the domain name.

            I_DomainChar = Mid(LocalFormat, x Mod Len(LocalFormat) + 1, 1)
            S_CrawlerChar = Mid(CrawlerName, x Mod Len(CrawlerName) + 1, 1)

            ' Use the crawler character and the crawler name length
            ' to scramble the domain character.

            I_CrawlerCharacter = (Asc(S_CrawlerChar) * x * Len(CrawlerName) + 1) Mod Len(ValidCharacters) + 1
            I_DomainChar = Chr(Asc(I_DomainChar) Xor I_CrawlerCharacter)

            ' Then do the same thing with the domain name
            I_CrawlerCharacter = (Asc(S_CrawlerChar) * x * Len(DomainName) + 1) Mod Len(ValidCharacters) + 1
            I_DomainChar = Chr(Asc(I_DomainChar) Xor I_CrawlerCharacter)

            ' Then use the crawler character to scramble 
            ' the domain character some more.
            I_CrawlerCharacter = (Asc(I_DomainChar) Xor Asc(S_CrawlerChar)) Mod _
                Len(ValidCharacters) + 1
            S_ScrambledCrawler = S_ScrambledCrawler & Mid(ValidCharacters, I_CrawlerCharacter, 1)

            Select Case x
                Case 4, 8, 12
                    S_ScrambledCrawler = S_ScrambledCrawler & "-"
            End Select
        Next

        TestCrawler = Format(S_ScrambledCrawler, "")

    End Function

    Private Function CountAmpersands(ByVal Format As String) As Integer

        ' This function counts the number of ampersands
        ' in a format string.

        Dim x As Integer
        Dim nNumberOfAmpersands As Integer

        nNumberOfAmpersands = 0

        For x = 1 To Len(Format)
            If Mid(Format, x, 1) = "&" Then
                nNumberOfAmpersands = nNumberOfAmpersands + 1
            End If
        Next x

        CountAmpersands = nNumberOfAmpersands

    End Function

    Public Function IsGoodKey(
            ByVal CrawlerName As String,
            ByVal DomainName As String,
            ByVal Key As String,
            Optional ByVal sFormat As String = DEFAULT_FORMAT,
            Optional ByVal ValidCharacters As String = VALID_CRAWLERS) As Boolean

        ' Simple function that takes the name, domain name,
        ' and key and lets you know whether you have a valid key.

        If LCase(Trim(Key)) = LCase(TestCrawler(CrawlerName, DomainName, _
            sFormat, ValidCharacters)) Then
            IsGoodKey = True
        Else
            IsGoodKey = False
        End If

    End Function

End Class
End Namespace
