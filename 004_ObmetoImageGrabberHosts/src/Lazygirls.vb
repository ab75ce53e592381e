' Walks a gallery. GetNextPage finds the anchor wrapping the next-arrow image and joins its href
' to the current link cut before its query string. GetLastLink follows the fullsize anchor,
' downloads that page and takes the src after an onclick starting with fullsize. The two domain
' helpers differ only in where they cut the link: at the first slash after the host, or at the
' first question mark.
Imports System
Imports System.Text.RegularExpressions

Public Class Lazygirls

    Public Shared Function GetNextPage(ByVal tcSource As String, ByVal tcLink As String) As String
        Dim lcRegEx As String = "(?<=\<a\s*href="")[^""]*(?=""\>\<img\s*src=""http\:\/\/www\.lazygirls\.info\/images\/nav_next\.gif"")"

        Dim loMatch As Match = Regex.Match(tcSource, lcRegEx, RegexOptions.IgnoreCase)
        If loMatch.Success Then
            Return GetDomainForBrowsing(tcLink) & loMatch.Value
        Else
            Return ""
        End If
    End Function

    Public Shared Function GetDomainForBrowsing(ByVal tcLink As String) As String
        Return Text.RegularExpressions.Regex.Match(tcLink, "http:\/\/[^\?]*(?=\?)|www[^\?]*(?=\?)", RegexOptions.IgnoreCase).Value
    End Function

    Public Shared Function GetDomain(ByVal tcLink As String) As String
        Return Regex.Match(tcLink, "http:\/\/[^\/]*(?=\/)|www[^\/]*(?=\/)", RegexOptions.IgnoreCase).Value
    End Function

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tcLink As String, ByVal tnTimeout As Long) As String
        Dim lcLink As String

        ' The greedy .* inside target="..." lets the match reach past other quotes on the same
        ' line, as long as >fullsize follows.
        lcLink = Regex.Match(tcSource, "(?<=href="")[^""]*(?=""\s*target="".*""\s*\>fullsize)", RegexOptions.IgnoreCase).Value

        If lcLink <> "" Then
            ' The href is treated as host-relative and gets the page link's scheme and host in
            ' front.
            lcLink = GetDomain(tcLink) & lcLink

            'Tem que abrir a foto completa e parsear o source para a imagem desejada
            Using myWebClient As New Obmeto.CommonLib.ExtendedWebClient(CInt(tnTimeout))

                ' Network errors from DownloadString are not caught here and reach the caller.
                Dim myStringWebResource As String = myWebClient.DownloadString(lcLink)
                Dim lcPicLink As String

                If myStringWebResource <> "" Then

                    lcPicLink = Regex.Match(myStringWebResource, "(?<=onclick\=""fullsize.*""\s*src="")[^""]*(?="")", RegexOptions.IgnoreCase).Value

                    ' Any text may lie between onclick="fullsize and src=", and the first such src
                    ' on the downloaded page is returned.
                    Return Regex.Match(myStringWebResource, "(?<=onclick\=""fullsize.*""\s*src="")[^""]*(?="")", RegexOptions.IgnoreCase).Value

                End If
            End Using
        End If

        ' Reached when there is no fullsize anchor or the downloaded page is empty.
        Return ""
    End Function
End Class
