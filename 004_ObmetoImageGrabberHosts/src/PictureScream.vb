Imports System.Text.RegularExpressions

Public Class PictureScream

    ''' <summary>
    ''' Get the link pointing to the last image
    ''' </summary>
    ''' <param name="tcSource">Source Code</param>
    ''' <param name="tcLink">Original Link</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tcLink As String) As String
        ' Reads the address inside the page's quoted [img]...[/img] code. When that is absent the
        ' original link comes back, so no error is reported.
        Dim loMatch As Match = Regex.Match(tcSource, "(?<=""\[img\])[^""]*(?=\[/img\]"")", RegexOptions.IgnoreCase)
        If loMatch.Success Then
            Return loMatch.Value
        Else
            Return tcLink
        End If
    End Function

End Class
