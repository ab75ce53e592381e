' Looks for an image address written as href:"..."} in script text. If none is found, the page
' link passed in comes back unchanged.
Imports System.Text.RegularExpressions

Public Class ImageSocket

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tcLink As String) As String
        Dim o As Match = Regex.Match(tcSource, "(?<=href:"")[^""]*(jpg|jpeg|bmp|png|tif|tiff)(?=""\})", RegexOptions.IgnoreCase)
        If o.Success Then
            Return o.Value
        Else
            Return tcLink
        End If
    End Function

End Class
