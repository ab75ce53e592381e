' Returns the first img src whose path holds a /i/ segment, or an empty string when none does.
Imports System.Text.RegularExpressions

Public Class ImagePorter

    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        Dim o As Match = Regex.Match(tcSource, "(?<=<img src="")[^""]*\/i\/[^""]*(?="")", RegexOptions.IgnoreCase)
        If o.Success Then
            Return o.Value
        Else
            Return ""
        End If
    End Function

End Class
