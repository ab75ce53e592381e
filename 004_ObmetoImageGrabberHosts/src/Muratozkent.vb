' Builds an absolute image address from a root-relative anchor href that ends in an image
' extension and is followed by &. It puts the page link's host in front and decodes HTML entities
' in the path.
Imports System.Text.RegularExpressions

Public Class Muratozkent

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tcLink As String) As String
        Dim o As Match = Regex.Match(tcSource, "(?<=<a href="")\/[^""]*(.jpg|.jpeg|.bmp|.png|.tif|.tiff)(?=&)", RegexOptions.IgnoreCase)
        Dim o2 As Match = Regex.Match(tcLink, "(?<=http:\/\/)[^\/]*(?=\/)", RegexOptions.IgnoreCase)
        If o.Success And o2.Success Then
            Return String.Format("http://{0}{1}", o2.Value, ReplaceSpecialChars(o.Value))
        Else
            Return ""
        End If
    End Function

    Private Shared Function ReplaceSpecialChars(ByVal tcString As String) As String
        Dim lcRet As String = tcString
        If lcRet <> Nothing Then
            lcRet = lcRet.Replace("&gt;", ">")
            lcRet = lcRet.Replace("&lt;", "<")
            lcRet = lcRet.Replace("&quot;", """")
            lcRet = lcRet.Replace("&apos;", "'")
            ' &amp; is decoded last, so text such as &amp;lt; becomes &lt; rather than <.
            lcRet = lcRet.Replace("&amp;", "&")
        End If
        Return lcRet
    End Function

End Class
