' Returns the first src value preceded by at least two whitespace characters, or an empty string.
Imports System.Text.RegularExpressions

Public Class ImgChili

    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        Dim o As Match = Regex.Match(tcSource, "(?<=\s{2,}src="")[^""]*(?="")", RegexOptions.IgnoreCase)
        If o.Success Then
            Return o.Value
        Else
            Return ""
        End If
    End Function

End Class
