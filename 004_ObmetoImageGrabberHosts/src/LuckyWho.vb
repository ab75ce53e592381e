' Extracts the original image's src and the Next link from a page, and returns an empty string
' when either is absent.
Imports System.Text.RegularExpressions

Public Class LuckyWho

    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        ' The greedy .* runs to the last "> on the line, and src is then read from inside that
        ' text, so other attributes may sit between class and src.
        Dim o As Match = Regex.Match(tcSource, "(?<=img class=""imgorig"").*(?="">)", RegexOptions.IgnoreCase)
        Dim o2 As Match
        If o.Success Then
            o2 = Regex.Match(o.Value, "(?<=src="")[^""]*(?="")", RegexOptions.IgnoreCase)
            If o2.Success Then Return o2.Value
        End If
        Return ""
    End Function

    Public Shared Function GetNextPage(ByVal tcSource As String) As String
        Dim o As Match = Regex.Match(tcSource, "(?<=href="")[^""]*(?="">Next)", RegexOptions.IgnoreCase)
        If o.Success Then
            Return o.Value
        Else
            Return ""
        End If
    End Function
End Class
