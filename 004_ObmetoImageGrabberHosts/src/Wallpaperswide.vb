''' <summary>
''' Parses Wallpaperswide listing and detail pages. Loadlinks builds FrameLink entries from a
''' listing, GetNextPage follows its pagination, and GetFinalLink picks the image that matches the
''' screen resolution on a detail page. Relative paths are made absolute by prefixing GetDomain of
''' the page link.
''' </summary>
Public Class Wallpaperswide

    Public Shared Function Loadlinks(ByVal source As String, ByVal link As String) As List(Of FrameLink)
        Dim loFrameLinks = New List(Of FrameLink)

        ' Runs three independent scans: relative .html links before a title attribute, absolute
        ' http image URLs, and alt texts ending in "HD Wide Wallpaper". The loop below pairs their
        ' entries by position.
        Dim loLinkMatches = Text.RegularExpressions.Regex.Matches(source, "(?<=\s+<a href="")\/[^""]*.html(?=""\s*title="")", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim loImageMatches = Text.RegularExpressions.Regex.Matches(source, "(?<=\s+<img src="")http:\/\/[^""]*(jpg|jpeg|bmp|gif|png)(?="")", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim loLegendMatches = Text.RegularExpressions.Regex.Matches(source, "(?<=alt="")[^""]*(?=\s+HD\s+Wide\s+Wallpaper)", Text.RegularExpressions.RegexOptions.IgnoreCase)

        ' Drops links that equal the end of the current page, along with duplicates, and keeps
        ' source order through AsOrdered.
        Dim loLinks = (From item As Text.RegularExpressions.Match In loLinkMatches _
            Where Not link.ToLower.EndsWith(item.Value) _
            Select item.Value) _
            .AsParallel.AsOrdered.WithExecutionMode(ParallelExecutionMode.ForceParallelism).Distinct

        Dim lnCount As Integer = loImageMatches.Count

        ' The image count drives the loop, so item i combines link i, image i and legend i.
        For i As Integer = 0 To lnCount - 1
            Dim lolink = New FrameLink(String.Format("{0}{1}", GetDomain(link), loLinks(i)), loImageMatches(i).Value, _
                                       loLegendMatches(i).Value)
            loFrameLinks.Add(lolink)
        Next

        Return loFrameLinks
    End Function

    Public Shared Function GetNextPage(ByVal source As String, ByVal link As String) As String
        Dim lcNext As String

        lcNext = Text.RegularExpressions.Regex.Match(source, "(?<=href="")[^""]*\d+(?="">Next)", Text.RegularExpressions.RegexOptions.IgnoreCase).Value
        If lcNext <> "" Then lcNext = String.Format("{0}{1}", GetDomain(link), lcNext)

        Return lcNext
    End Function

    Public Shared Function GetDomain(ByVal tcLink As String) As String
        Return Text.RegularExpressions.Regex.Match(tcLink, "http:\/\/[^\/]*(?=\/)|www[^\/]*(?=\/)", Text.RegularExpressions.RegexOptions.IgnoreCase).Value
    End Function

    Public Shared Function GetFinalLink(ByVal source As String, ByVal link As String) As String
        Dim loResMatches As Text.RegularExpressions.MatchCollection
        Dim loMatch As Text.RegularExpressions.Match
        Dim loFinal As Text.RegularExpressions.Match
        Dim lcLink As String
        Dim lcLinkFinal As String


        loResMatches = Text.RegularExpressions.Regex.Matches(source, "href=""[^""]*"">\d+x\d+<\/a>", Text.RegularExpressions.RegexOptions.IgnoreCase)
        loMatch = (From item As Text.RegularExpressions.Match In loResMatches _
                  Where Text.RegularExpressions.Regex.Match(item.Value, String.Format(">{0}</a>", GetRes), Text.RegularExpressions.RegexOptions.IgnoreCase).Success _
                  Select item) _
                  .AsParallel.AsOrdered.WithExecutionMode(ParallelExecutionMode.ForceParallelism).FirstOrDefault

        ' When no link is labelled exactly like the screen, the widest size is used. For example,
        ' a 1366x768 screen offered 1920x1080 and 1280x720 gets the 1920 link.
        If loMatch Is Nothing Then
            ' se nao achou com a resolucao atual, pega a primeira disponivel
            loFinal = (From item As Text.RegularExpressions.Match In loResMatches _
                       Order By CInt(Text.RegularExpressions.Regex.Match(item.Value, "(?<=>)\d+(?=x\d+<\/a>)", Text.RegularExpressions.RegexOptions.IgnoreCase).Value) Descending _
                       Select item) _
                       .AsParallel.AsOrdered.WithExecutionMode(ParallelExecutionMode.ForceParallelism).FirstOrDefault

            If Not loFinal Is Nothing Then

                lcLink = Text.RegularExpressions.Regex.Match(loFinal.Value, "(?<=href="")[^""]*(jpg|jpeg|bmp|gif|png|tif|tiff)(?="")", Text.RegularExpressions.RegexOptions.IgnoreCase).Value
                If lcLink <> "" Then
                    lcLinkFinal = String.Format("{0}{1}", GetDomain(link), lcLink)
                    Return lcLinkFinal
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Else
            ' The href must end in an image extension; otherwise an empty string is returned.
            lcLink = Text.RegularExpressions.Regex.Match(loMatch.Value, "(?<=href="")[^""]*(jpg|jpeg|bmp|gif|png|tif|tiff)(?="")", Text.RegularExpressions.RegexOptions.IgnoreCase).Value
            If lcLink <> "" Then
                lcLinkFinal = String.Format("{0}{1}", GetDomain(link), lcLink)
                Return lcLinkFinal
            Else
                Return ""
            End If
        End If

    End Function

    Private Shared Function GetRes() As String
        ' Width and height of the primary screen, e.g. "1920x1080", matched against the link
        ' texts.
        Return String.Format("{0}x{1}", My.Computer.Screen.Bounds.Width.ToString, My.Computer.Screen.Bounds.Height.ToString)
    End Function

End Class
