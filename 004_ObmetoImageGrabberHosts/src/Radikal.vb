Imports System.Text.RegularExpressions

Public Class Radikal

    ''' <summary>
    ''' Get the link to the image
    ''' </summary>
    ''' <param name="tcSource">Source code</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        Dim lcReturn As String
        ' Takes the image_src href only when it ends in an image extension. Otherwise it returns
        ' "", which GrabLink reports as no_img.
        Dim loMatch As Match = Regex.Match(tcSource, "(?<=""image_src"" href="")[^""]*(jpg|jpeg|bmp|png|tif|tiff)(?="")", RegexOptions.IgnoreCase)

        If loMatch.Success Then
            lcReturn = loMatch.Value
        Else
            lcReturn = ""
        End If

        Return lcReturn
    End Function

End Class
