Imports System
Imports System.Text.RegularExpressions

Public Class IMGEX

    Public Shared Function GetLastLink(ByVal source As String) As String
        ' An anchor href in single quotes is tried first, then the src of the "centred" img.
        ' The result is "" if neither matches.
        Dim laRet As String = Regex.Match(source, "(?<=<a href=')[^']*(jpg|jpeg|tif|tiff|bmp)(?=')", RegexOptions.IgnoreCase).Value
        If laRet = "" Then
            laRet = Regex.Match(source, "(?<=<img\s*class='centred'\s*src=')[^']*(jpg|jpeg|tif|tiff|bmp)(?=')", RegexOptions.IgnoreCase).Value
        End If

        Return laRet
    End Function
End Class
