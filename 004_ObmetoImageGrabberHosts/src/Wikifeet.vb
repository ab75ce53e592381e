''' <summary>
''' Fetches a Wikifeet page through CommonLib.Webpage, passing "mp_button" and "click" to GetSource,
''' and recognises Wikifeet image links.
''' </summary>
Public Class Wikifeet

    Public Shared Function GetWholePage(ByVal tcLink As String, ByVal tnTimeout As Integer) As String
        Dim lcPage As String = Nothing
        Using loWeb As New CommonLib.Webpage(tcLink, tnTimeout)
            lcPage = loWeb.GetSource(tcLink, tnTimeout, "mp_button", "click")
        End Using

        Return lcPage
    End Function

    Public Shared Function IsWikifeet(ByVal tcLink As String) As Boolean
        Dim llIsWikifeet As Boolean
        Dim loMatch As Text.RegularExpressions.Match

        loMatch = Text.RegularExpressions.Regex.Match(tcLink, "^http:\/\/.*wikifeet\.com.*(jpg|jpeg|bmp|gif|png)$", Text.RegularExpressions.RegexOptions.IgnoreCase)
        llIsWikifeet = loMatch.Success

        Return llIsWikifeet
    End Function

End Class
