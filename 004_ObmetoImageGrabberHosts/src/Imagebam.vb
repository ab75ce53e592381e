' Returns the first single-quoted anchor href ending in an image extension. The href either closes
' there or goes on with a ?download query, which is left out. tif and tiff count only when tlTiff
' is True.
Imports System.Text.RegularExpressions

Public Class Imagebam

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tlTiff As Boolean) As String
        Dim lcReg As String = "(?<=<a href=')[^']*(jpg|jpeg|bmp|gif|png)(?=')|(?<=<a href=')[^']*(jpg|jpeg|bmp|gif|png)(?=\?download[^']*')"

        If tlTiff Then lcReg = "(?<=<a href=')[^']*(jpg|jpeg|bmp|gif|png|tif|tiff)(?=')|(?<=<a href=')[^']*(jpg|jpeg|bmp|gif|png|tif|tiff)(?=\?download[^']*')"

        Return Regex.Match(tcSource, lcReg, RegexOptions.IgnoreCase).Value
    End Function

End Class
