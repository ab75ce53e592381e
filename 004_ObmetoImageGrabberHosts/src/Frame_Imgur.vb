''' <summary>
''' Handles frame lines carrying the imgur-album marker. It takes the frame address from the line's
''' src attribute, downloads that page and turns every data-src value into a FrameLink.
''' </summary>
Friend Class Frame_Imgur
    Inherits BaseFrame

    Public Sub New(tnTimeout As Integer)
        MyBase.New("imgur-album", tnTimeout)
    End Sub

    Public Overrides Sub LoadLinks(tcFrameLine As String)
        Dim lnStart As Integer, lnEnd As Integer, lcLink As String, lcSource As String

        ' Cleared first so that a line without a usable src leaves Links empty.
        Links.Clear()

        If tcFrameLine.Contains("src=") Then

            ' 5 covers src= and its opening quote.
            lnStart = tcFrameLine.ToLower.IndexOf("src=") + 5

            If lnStart >= 0 Then
                lnEnd = tcFrameLine.IndexOf("""", lnStart)

                If lnEnd > lnStart Then
                    SetFrameLink(tcFrameLine.Substring(lnStart, lnEnd - lnStart))
                Else
                    Exit Sub
                End If
            Else
                Exit Sub

            End If
        Else
            Exit Sub
        End If

        lcSource = GetSource(FrameLink)

        lnStart = 0

        While lnStart >= 0
            lnStart = lcSource.ToLower.IndexOf("data-src=", lnStart)

            If lnStart >= 0 Then

                ' 10 covers data-src= and its opening quote. The search resumes from here, so the
                ' loop ends when no further data-src is found.
                lnStart += 10
                lnEnd = lcSource.ToLower.IndexOf("""", lnStart)

                If lnEnd > lnStart Then
                    lcLink = lcSource.Substring(lnStart, lnEnd - lnStart)
                    Links.Add(New FrameLink(ExtractImageLink(lcLink), lcLink))
                End If

            End If
        End While
    End Sub

    Private Function ExtractImageLink(tcThumbLink As String) As String
        Dim lcFinal As String, lcInitial As String

        ' Drops the single character before the last dot: abcXs.jpg gives abcX.jpg.
        lcFinal = tcThumbLink.Remove(0, tcThumbLink.LastIndexOf(".")) '.jpg
        lcInitial = Left(tcThumbLink, tcThumbLink.LastIndexOf(".") - 1)

        Return lcInitial & lcFinal
    End Function

End Class
