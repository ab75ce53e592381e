' Returns the first single-quoted anchor href ending in jpg, jpeg, tif, tiff or bmp, or else the
' centred img's src, or an empty string.
Imports System
Imports System.Text.RegularExpressions

Public Class IMGEX

    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        Dim lcRet As String = Regex.Match(tcSource, "(?<=<a href=')[^']*(jpg|jpeg|tif|tiff|bmp)(?=')", RegexOptions.IgnoreCase).Value
        If lcRet = "" Then
            lcRet = Regex.Match(tcSource, "(?<=<img\s*class='centred'\s*src=')[^']*(jpg|jpeg|tif|tiff|bmp)(?=')", RegexOptions.IgnoreCase).Value
        End If

        Return lcRet
    End Function
End Class
