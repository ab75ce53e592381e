' Reads the full image link, the next-page link and a link's scheme and host from page text, and
' returns an empty string when nothing matches.
Imports System.Text.RegularExpressions
Imports System.Web

Public Class IWM
    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tlGetTiff As Boolean) As String
        ' Only hrefs followed by rel="prettyPhoto are taken. When tlGetTiff is False, the tif and
        ' tiff endings are left out of the accepted list.
        Dim lcRegEx As String = "(?<=href="")[^""]*(jpg|jpeg|tif|tiff|bpm)(?=""\s*rel=""prettyPhoto)"
        Dim lcLastLink As String

        If Not tlGetTiff Then
            lcRegEx = "(?<=href="")[^""]*(jpg|jpeg|bpm)(?=""\s*rel=""prettyPhoto)"
        End If

        lcLastLink = Regex.Match(tcSource, lcRegEx, RegexOptions.IgnoreCase).Value

        'Caso não encontre, tenta o link pela imagem
        If lcLastLink = "" Then
            Dim loMatchs As MatchCollection = Regex.Matches(tcSource, "(?<=src="")[^""]*\.jpg(?="")", RegexOptions.IgnoreCase)
            If loMatchs.Count > 0 Then
                ' The fallback takes the last .jpg src on the page, not the first.
                lcLastLink = loMatchs(loMatchs.Count - 1).Value
            End If
        End If

        Return lcLastLink

    End Function

    Public Shared Function GetNextPage(ByVal tcSource As String) As String
        Return Regex.Match(tcSource, "(?<=<li\s*class=""pager-next last""><a href="")[^""]*(?="")", RegexOptions.IgnoreCase).Value
    End Function

    Public Shared Function GetDomain(ByVal tcLink As String) As String
        Dim loMatch As Match = Regex.Match(tcLink, "http:\/\/[^\/]*(?=\/)|www[^\/]*(?=\/)", RegexOptions.IgnoreCase)
        Return loMatch.Value
    End Function
End Class
