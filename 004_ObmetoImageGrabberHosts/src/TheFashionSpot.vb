''' <summary>
''' Finds the forum's next-page link from the href placed just before title="Next Page and returns
''' it as an absolute URL, or an empty string when there is none.
''' </summary>
Public Class TheFashionSpot

    Private Shared ccWebPage As String = "http://forums.thefashionspot.com"

    Public Shared Function GetNextPage(ByVal tcSource As String, ByVal tcMainPage As String) As String
        Dim loMatches As System.Text.RegularExpressions.MatchCollection

        loMatches = Text.RegularExpressions.Regex.Matches(tcSource, "(?<=href="")[^""]*(?="" title=""Next Page)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        If loMatches.Count > 0 Then
            Dim lcNextPage As String
            lcNextPage = loMatches(0).Value
            If Not tcMainPage.ToLower().Trim.EndsWith(lcNextPage.ToLower.Trim) Then
                If lcNextPage.Trim.ToLower.StartsWith("http://") Then
                    Return lcNextPage
                Else
                    If Not lcNextPage.StartsWith("/") Then lcNextPage = "/" & lcNextPage
                    Return String.Format("{0}{1}", ccWebPage, lcNextPage)
                End If
            End If
        End If
        Return ""
    End Function

End Class
