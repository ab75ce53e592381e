''' <summary>Puts the cookies of a web page into the process's cookie container (GetCookies).</summary>
<Serializable()> _
Public Class CookieJar
    ''' <param name="tcCookies">The page's cookies as "a=1; b=2" (WebBrowser.Document.Cookie)</param>
    ''' <param name="toUrl">The page they belong to</param>
    Public Sub Add(ByVal tcCookies As String, ByVal toUrl As Uri)
        If tcCookies = Nothing Then Exit Sub
        SharedClass.GetCookies.SetCookies(toUrl, tcCookies.Replace(";", ","))
    End Sub
End Class
