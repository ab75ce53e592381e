' Returns the first src value in the page that contains id= plus the id taken from the given link,
' or an empty string when none matches.
Imports System.Text.RegularExpressions

Public Class HotinkImage

    Public Shared Function GetLastLink(tcSource As String, tcLink As String) As Object
        Dim lcPath As String, lcItem As String

        lcPath = Regex.Match(tcLink, "(?<=id=).*", RegexOptions.IgnoreCase).Value

        lcItem = String.Format("(?<=src="")[^""]*id={0}[^""]*(?="")", lcPath)

        Return Regex.Match(tcSource, lcItem, RegexOptions.IgnoreCase).Value

    End Function


End Class
