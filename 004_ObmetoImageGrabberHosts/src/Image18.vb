' Joins the page link's host to the src of the img with id picture, skipping the two characters
' after its opening quote. Returns an empty string unless both parts are found.
Imports System.Text.RegularExpressions

Public Class Image18

    Public Shared Function GetLastLink(ByVal tcSource As String, ByVal tcLink As String) As String
        Dim o As Match = Regex.Match(tcSource, "(?<=<img id=""picture"" src=""..)[^""]*(?="")", RegexOptions.IgnoreCase)
        Dim o2 As Match = Regex.Match(tcLink, "(?<=http:\/\/)[^\/]*(?=\/)", RegexOptions.IgnoreCase)
        If o.Success And o2.Success Then
            Return String.Format("http://{0}/{1}", o2.Value, o.Value)
        Else
            Return ""
        End If

    End Function
End Class
