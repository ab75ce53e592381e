' Shared helpers that pull pager and image addresses out of a wallpaper site's HTML. They make
' relative addresses absolute against the stored site root and return an empty string when nothing
' applies.
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Text.RegularExpressions

Public Class FreeWallpapersBase

    Private Shared ccWebPage As String = "http://www.freewallpapersbase.com"

    Public Shared Function GetNextPage(tcSource As String, tcMainPage As String) As String
        Dim laMatch As MatchCollection, lcString As String

        laMatch = Regex.Matches(tcSource, "(?<=href="")[^""]*(?="">next</a>)", RegexOptions.IgnoreCase)

        If laMatch.Count > 0 Then
            lcString = laMatch.Item(0).Value

            ' If the main page already ends with the next link, the result is empty, just as when
            ' no next link exists.
            If Not tcMainPage.ToLower.Trim.EndsWith(lcString.ToLower.Trim) Then

                If lcString.Trim.ToLower.StartsWith("http://") Then
                    Return lcString
                ElseIf Not lcString.StartsWith("/") Then
                    lcString = "/" & lcString
                End If

                Return String.Format("{0}{1}", ccWebPage, lcString)

            End If

        End If

        Return ""

    End Function

    Public Shared Function GetLastLink(tcSource As String) As String
        Dim laMatch As MatchCollection, lcString As String

        ' Takes the first href followed by the literal text " title= ".
        laMatch = Regex.Matches(tcSource, "(?<=href="")[^""]*(?="" title= "")", RegexOptions.IgnoreCase)

        If laMatch.Count > 0 Then
            lcString = laMatch.Item(0).Value

            If Not lcString.StartsWith("/") Then
                lcString = "/" & lcString
            End If

            Return String.Format("{0}{1}", ccWebPage, lcString)

        Else
            Return ""
        End If

    End Function

End Class
