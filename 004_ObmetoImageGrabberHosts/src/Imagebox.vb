Imports System.Text.RegularExpressions
Imports System.Web
Public Class Imagebox

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tcLink As String) As String
        Dim lcRet As String = Nothing
        ' This is the text after the last "/". With no slash, LastIndexOf gives -1 and the
        ' whole link is taken.
        Dim lcImageName As String = tcLink.Substring(tcLink.LastIndexOf("/") + 1, tcLink.Length - tcLink.LastIndexOf("/") - 1)

        ' The name is escaped, so characters such as "." or "(" in it match themselves.
        Dim o As Match = Regex.Match(tcSource, String.Format("(?<=img alt=""{0}"" class=""box"" id=""img"" onclick=""rs\(\)"" src="")[^""]*(?="")", Regex.Escape(lcImageName)), RegexOptions.IgnoreCase)
        If o.Success Then
            ' Attribute values hold HTML entities, for example "&amp;" for "&".
            lcRet = HttpUtility.HtmlDecode(o.Value)
        Else
            ' As a fallback, the first src containing the name is used. The result is "" if
            ' there is none.
            lcImageName = Regex.Match(tcLink, "(?<=\/)[^\/]*$", RegexOptions.IgnoreCase).Value
            lcRet = Regex.Match(tcSource, String.Format("(?<=src\="")[^""]*{0}[^""]*(?="")", Regex.Escape(lcImageName)), RegexOptions.IgnoreCase).Value
        End If

        Return lcRet
    End Function

End Class
