' Chooses an image link from hrefs that follow a single-quoted type='image/...' attribute, and
' gets a picture name from the page or from its link.
Imports System.Text.RegularExpressions

Public Class LOC

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tlGetTiff As Boolean)
        Dim loTIFFMatch As MatchCollection = Regex.Matches(tcSource, "(?<=type='image/(tif|tiff)'\s*href="")[^""]*(?="")", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        ' A TIFF is returned only when asked for and present. Otherwise the third non-TIFF href is
        ' used, so with four matches it is the one at index 2, and fewer than three give an empty
        ' string.
        If loTIFFMatch.Count > 0 And tlGetTiff Then
            Return loTIFFMatch.Item(0).Value
        Else
            Dim loBMPMatch As MatchCollection = Regex.Matches(tcSource, "(?<=type='image/(jpg|jpeg|bmp|png|gif)'\s*href="")[^""]*(?="")", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If loBMPMatch.Count >= 3 Then
                Return loBMPMatch.Item(2).Value
            Else
                Return ""
            End If
        End If

    End Function

    Public Shared Function GetName(ByVal tcSource As String, ByVal tcLink As String) As String
        Dim o As Match = Regex.Match(tcSource, "(?<=content=""\[)[^""]*(?=\]"")", RegexOptions.IgnoreCase)
        If o.Success Then
            Return o.Value
        Else
            ' A link ending in a slash matches an empty last segment and returns an empty name, so
            ' Pic is used only for a link with no slash at all.
            Dim o1 As Match = Regex.Match(tcLink, "(?<=\/)[^\/]*$", RegexOptions.IgnoreCase)
            If o1.Success Then
                Return o1.Value
            Else
                Return "Pic"
            End If
        End If
    End Function
End Class
