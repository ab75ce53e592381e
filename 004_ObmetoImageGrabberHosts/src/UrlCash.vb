''' <summary>
''' Returns the single-quoted value assigned as linkDestUrl = '...' in the page source, ignoring
''' case, or an empty string when there is none.
''' </summary>
Public Class UrlCash

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tlGetTiff As Boolean) As String
        Dim lcFinalLink As String
        Dim loMatch As System.Text.RegularExpressions.Match

        loMatch = Text.RegularExpressions.Regex.Match(tcSource, "(?<=linkDestUrl = ')[^']*(?=')", Text.RegularExpressions.RegexOptions.IgnoreCase)
        lcFinalLink = loMatch.Value

        Return lcFinalLink
    End Function

End Class
