' Returns the src of the first tag written exactly as <img src="...", or an empty string.
Imports System.Text.RegularExpressions

Public Class ImageTwist

    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        Dim o As Match = Regex.Match(tcSource, "(?<=<img src="")[^""]*(?="")", RegexOptions.IgnoreCase)
        If o.Success Then
            Return o.Value
        Else
            Return ""
        End If
    End Function

End Class
