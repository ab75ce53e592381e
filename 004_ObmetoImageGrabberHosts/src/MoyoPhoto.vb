' Returns the first single-quoted value attribute ending in an image extension that directly
' closes a table cell, or an empty string.
Imports System.Text.RegularExpressions

Public Class MoyoPhoto

    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        Dim o As Match = Regex.Match(tcSource, "(?<=value=')[^']*(jpg|jpeg|bmp|png|tif|tiff)(?='></td>)", RegexOptions.IgnoreCase)
        If o.Success Then
            Return o.Value
        Else
            Return ""
        End If
    End Function

End Class
