' Takes the src of an img that directly ends a table cell, with tif and tiff allowed only when
' tlTiff is True, and puts the page link's scheme and host in front of it.
Imports System.Text.RegularExpressions

Public Class ImageTitan

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tcLink As String, ByVal tlTiff As Boolean) As String
        Dim lcReg As String = "(?<=<img\s+src="")[^""]*(jpg|jpeg|gif|png|bmp)(?="">\s*<\/td>)"
        Dim lcRet As String

        If tlTiff Then lcReg = "(?<=<img\s+src="")[^""]*(jpg|jpeg|gif|png|bmp|tif|tiff)(?="">\s*<\/td>)"
        lcRet = Regex.Match(tcSource, lcReg, RegexOptions.IgnoreCase).Value

        If lcRet.Trim <> "" Then
            ' This is the same pattern as IWM.GetDomain. If it finds nothing, the result starts
            ' with a bare slash.
            Dim lcDominio As String = Regex.Match(tcLink, "http:\/\/[^\/]*(?=\/)|www[^\/]*(?=\/)", RegexOptions.IgnoreCase).Value
            Return lcDominio & "/" & lcRet
        Else
            Return ""
        End If

    End Function

End Class
