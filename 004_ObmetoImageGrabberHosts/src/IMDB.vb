Imports System
Imports System.Text.RegularExpressions

Public Class IMDB

    ''' <summary>
    ''' Returns the link to the next page
    ''' </summary>
    ''' <param name="tcSource">The source of the current page</param>
    ''' <param name="tcCurrentLink">The current link of the page</param>
    Public Shared Function GetNextPage(ByVal tcSource As String, ByVal tcCurrentLink As String) As String
        Dim lcRet As String = Nothing
        ' Without Singleline, ".*" stays on one line but is greedy, so the capture runs to the
        ' last "&raquo;</a>" on that line.
        Dim o As Match = Regex.Match(tcSource, "(?<=<a href="").*(?=&raquo;<\/a\>)", RegexOptions.IgnoreCase)
        Dim lnStart As Integer
        Dim lnEnd As Integer
        Dim lcProximaPagina As String

        If o.Success Then
            If o.Value.Contains("""") Then
                'Pega o nome e numero da proxima pagina
                lnStart = o.Value.ToLower.IndexOf("=")
                If lnStart >= 0 Then
                    lnEnd = o.Value.ToLower.IndexOf("""", lnStart)
                    If lnEnd > lnStart Then
                        lcProximaPagina = o.Value.Substring(lnStart + 1, lnEnd - lnStart - 1)

                        ' A trailing page number is replaced. For example, "...?page=10"
                        ' becomes "...?page=11". Other links get "?page=N" appended.
                        If Regex.IsMatch(tcCurrentLink, "\?page=\d+$", RegexOptions.IgnoreCase) Then
                            lcRet = Regex.Replace(tcCurrentLink, "(?<=\?page=)\d+$", lcProximaPagina, RegexOptions.IgnoreCase)
                        Else
                            lcRet = tcCurrentLink & String.Format("?page={0}", lcProximaPagina)
                        End If

                    End If
                End If

            End If
        End If
        Return lcRet
    End Function

    ''' <summary>
    ''' Returns Nothing when there is no image_src link or no closing quote.
    ''' </summary>
    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        Dim lcRet As String = Nothing
        Dim lnStart As Integer = tcSource.ToLower.IndexOf("<link rel=""image_src"" href=""")
        Dim lnEnd As Integer
        If lnStart >= 0 Then
            ' 28 is the length of `<link rel="image_src" href="`, so the start lands on the
            ' URL.
            lnStart = lnStart + 28
            lnEnd = tcSource.ToLower.IndexOf("""", lnStart)

            If lnEnd > lnStart Then
                lcRet = tcSource.Substring(lnStart, lnEnd - lnStart)
            End If
        End If
        Return lcRet
    End Function

End Class
