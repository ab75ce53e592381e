Imports System.Text.RegularExpressions

Public Class SkinsBE
    Public Shared Function CheckLink(ByVal tcLink As String) As Boolean
        Dim loMatch As Match = Regex.Match(tcLink, "http://.*/thread\d*-\d*.html.*", RegexOptions.IgnoreCase)

        Return loMatch.Success
    End Function

    Public Shared Function ParseLink(ByVal tcLink As String) As String
        ' Every hyphen is removed along with any digits after it, e.g. thread12-3.html becomes
        ' thread12.html.
        Dim lcReturn As String = Regex.Replace(tcLink, "-\d*", "", RegexOptions.IgnoreCase)

        Return lcReturn
    End Function

End Class
