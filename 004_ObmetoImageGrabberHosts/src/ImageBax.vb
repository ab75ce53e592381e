' Returns the src of the first img whose address is followed by a ?id= query, with the query left
' out, or an empty string.
Imports System.Text.RegularExpressions

Public Class ImageBax

    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        Dim o As Match = Regex.Match(tcSource, "(?<=<img src="")[^""]*(?=\?id=)", RegexOptions.IgnoreCase)
        If o.Success Then
            Return o.Value
        Else
            Return ""
        End If
    End Function

End Class
