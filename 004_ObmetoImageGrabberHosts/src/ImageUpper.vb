' Returns the first src value ending in a common image extension, ignoring case, or an empty
' string when there is none.
Imports System.Text.RegularExpressions

Public Class ImageUpper

    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        Dim o As Match = Regex.Match(tcSource, "(?<=src="")[^""]*(jpg|jpeg|bmp|png|tif|tiff)(?="")", RegexOptions.IgnoreCase)
        If o.Success Then
            Return o.Value
        Else
            Return ""
        End If
    End Function

End Class
