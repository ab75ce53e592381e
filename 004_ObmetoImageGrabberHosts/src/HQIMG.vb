' Pulls addresses out of a page's HTML text with regular expressions: anchor targets, thumbnail
' paths ending in ?action=thumb, the full image path and the link to the following page. GetName
' takes one thumbnail path from GetSrc and keeps only its file name. All functions are shared and
' keep no state. GetLastLink and GetNextPage return Nothing when nothing matches, and otherwise
' put the matched path on a fixed host.
Imports System.Text.RegularExpressions
Imports System.Web

Public Class HQIMG

    ''' <summary>
    ''' Searches all links.
    ''' </summary>
    Public Shared Function GetHRef(ByVal tcSource As String) As MatchCollection
        ' The lookarounds keep the quotes out of the value. The first character may be anything
        ' except a quote or comma, and later ones must be URL characters, so an href holding a
        ' space is skipped.
        Return Regex.Matches(tcSource, "(?<=href="")[^"",][0-9a-zA-Z#:\/\=\.\-_?%&+;]*(?="")", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Returns a matchcollection of all thumbs.
    ''' </summary>
    Public Shared Function GetSrc(ByVal tcSource As String) As MatchCollection
        Return Regex.Matches(tcSource, "(?<=img src="")/[^"",][0-9a-zA-Z#:\/\=\.\-_?%&+;]*(\?action=thumb)(?="")", RegexOptions.IgnoreCase)
    End Function

    Public Shared Function GetName(ByVal tcLink As String) As String
        ' For example, "/a/b/pic.jpg?action=thumb" loses its suffix and splits into "", "a", "b"
        ' and "pic.jpg", and the last part is returned.
        Dim lcRet As String = tcLink.Replace("?action=thumb", "")
        Dim lcParts() As String = lcRet.Split("/"c)
        Dim lnIndex As Integer = lcParts.GetUpperBound(0)
        Return lcParts(lnIndex)
    End Function

    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        Dim lcRet As String = Nothing
        ' The lookbehind needs src="/, then any one character, then /, and that prefix is left out
        ' of the value appended to the host.
        Dim o As Match = Regex.Match(tcSource, "(?<=img src=""/./)[^"",][0-9a-zA-Z#:\/\=\.\-_?%&+;]*(\.jpg|\.jpeg|\.bmp|\.png|\.tiff|\.tif|\.gif)(?="")", RegexOptions.IgnoreCase)
        If o.Success Then
            lcRet = String.Format("http://hqimg.com/{0}", o.Value)
        End If
        Return lcRet
    End Function

    Public Shared Function GetNextPage(ByVal tcSource As String, ByVal tcCurrentLink As String)
        Dim lcRet As String = Nothing
        Dim lcRegEx As String
        Dim lnCurrentPage As Integer
        Dim o As Match = Regex.Match(tcCurrentLink, "(?<=\/\?page=)\d*", RegexOptions.IgnoreCase)
        If o.Success Then
            ' A link ending /?page=3 gives 4, and the page is then searched for an href ending in
            ' page=4.
            lnCurrentPage = CInt(o.Value.Trim) + 1
            lcRegEx = String.Format("(?<=href=""\/)[^"",][0-9a-zA-Z#:\/\=\.\-_?%&+;]*(/?page={0})(?="")", lnCurrentPage.ToString)
            Dim o2 As Match = Regex.Match(tcSource, lcRegEx, RegexOptions.IgnoreCase)
            If o2.Success Then
                lcRet = String.Format("http://hqimg.com/{0}", o2.Value)
            End If
        End If
        Return lcRet
    End Function


End Class
