' Resolves an image page to an image URL. If the page links to a "full/" view, that page is
' downloaded with the millisecond timeout and its single-quoted img src ending in a known image
' extension is taken; otherwise the same pattern is tried on the given source. Returns "" when
' nothing matches, and download errors reach the caller.
Imports System.Text.RegularExpressions

Public Class Postimage

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tnTimeout As Integer) As String

        Dim loMatch As Match = Regex.Match(tcSource, "(?<=href=')[^']*full/(?=')", RegexOptions.IgnoreCase)
        If loMatch.Success Then
            Dim lcSource As String = GetSource(loMatch.Value, tnTimeout)
            Dim loMatch2 As Match = Regex.Match(lcSource, "(?<=<img src=')[^']*(jpg|jpeg|bmp|png|tif|tiff)(?=')", RegexOptions.IgnoreCase)
            If loMatch2.Success Then
                Return loMatch2.Value
            End If
        Else
            Dim loMatch2 As Match = Regex.Match(tcSource, "(?<=<img src=')[^']*(jpg|jpeg|bmp|png|tif|tiff)(?=')", RegexOptions.IgnoreCase)
            If loMatch2.Success Then
                Return loMatch2.Value
            End If
        End If

        Return ""

    End Function

    Private Shared Function GetSource(ByVal tcLink As String, ByVal tnTimeout As Integer) As String
        Using loE As New Obmeto.CommonLib.ExtendedWebClient(tnTimeout)
            Return loE.DownloadString(tcLink)
        End Using
    End Function

End Class
