' Turns a photo page into an image URL. A thumbnail view_photo src is cut before its query string
' and loses its tn- prefix. Otherwise the page's "original" link is followed, downloaded, and its
' view_photo src taken. GetDomain makes each path absolute, and an empty string means nothing was
' found.
Imports System.Text.RegularExpressions

Public Class ShareNX2

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tcLink As String, ByVal tnTimeout As Long) As String
        Dim lcLink As String = Regex.Match(tcSource, "(?<=\<img\s+class\=""view_photo""\s+src\="")[^""]*(?=\?.*"")", RegexOptions.IgnoreCase).Value
        Dim lcSource As String


        If lcLink.Trim <> "" Then ' if it is a thumb
            lcLink = GetDomain(tcLink) & Regex.Replace(lcLink, "(?<=\/)tn-", "")
        Else ' if not a thumb
            ' try to find the original link
            lcLink = Regex.Match(tcSource, "(?<=\<a\s+href\="")[^""]*(?=""\>\<span\>original\<\/span\>)", RegexOptions.IgnoreCase).Value
            If lcLink.Trim <> "" Then ' original link found get source and look for the image
                lcLink = GetDomain(tcLink) & lcLink
                lcSource = GetSource2(lcLink, CInt(tnTimeout))
                If lcSource.Trim <> "" Then
                    lcLink = Regex.Match(lcSource, "(?<=\<img\s+class\=""view_photo""\s+src\="")[^""]*", RegexOptions.IgnoreCase).Value
                    If lcLink.Trim <> "" Then
                        lcLink = GetDomain(tcLink) & lcLink
                    End If
                End If
            End If
        End If

        Return lcLink
    End Function

    Public Shared Function GetDomain(ByVal tcLink As String) As String
        Dim loMatch As Match = Regex.Match(tcLink, "http:\/\/[^\/]*(?=\/)|www[^\/]*(?=\/)", RegexOptions.IgnoreCase)

        Return loMatch.Value

    End Function

    Private Shared Function GetSource2(ByVal tcLink As String, ByVal tnTimeout As Integer) As String
        Using loE As New Obmeto.CommonLib.ExtendedWebClient(tnTimeout)
            Return loE.DownloadString(tcLink)
        End Using
    End Function

End Class
