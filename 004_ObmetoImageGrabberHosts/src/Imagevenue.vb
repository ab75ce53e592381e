' Reads the image path from the first alt value ending in an image extension, with tif and tiff
' only when tlTiff is True. It puts the page link's scheme and host in front, or returns an empty
' string.
Imports System.Text.RegularExpressions

Public Class Imagevenue

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tcLink As String, ByVal tlTiff As Boolean) As String
        Dim lcReg As String = "(?<=alt="")[^""]*(jpg|jpeg|bmp|gif|png)(?="")"
        Dim lcRet As String

        If tlTiff Then lcReg = "(?<=alt="")[^""]*(jpg|jpeg|bmp|gif|png|tif|tiff)(?="")"
        lcRet = Regex.Match(tcSource, lcReg, RegexOptions.IgnoreCase).Value

        If lcRet.Trim <> "" Then
            Dim lcDominio As String = Regex.Match(tcLink, "http:\/\/[^\/]*(?=\/)|www[^\/]*(?=\/)", RegexOptions.IgnoreCase).Value
            Return lcDominio & "/" & lcRet
        Else
            Return ""
        End If

    End Function

End Class
