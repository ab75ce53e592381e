' Reads values out of a gallery page's HTML and can walk an album's paged thumbnail listing. The
' constructors take the page HTML that is already loaded and pull out its title, the current and
' total picture counts, the next-picture link and the current picture link. LoadNext fetches the
' next page and parses it the same way. Browse starts a BackgroundWorker that runs the recursive
' BrowseAlbum pair: each call parses lcSource, then fetches the next page into lcSource and
' recurses. All of these share lcSource, which each fetch overwrites.
Imports System.Web.HttpUtility
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Public Class Zimbio

    Enum ZIMBIO_STATUS
        Stopped = 0
        Browsing = 1
    End Enum

    ''' <summary>
    ''' HTML of the page being parsed; it is overwritten by every fetch in LoadNext and BrowseAlbum.
    ''' </summary>
    Private lcSource As String = Nothing
    ''' <summary>
    ''' Absolute next-picture link found by SetCurrent; LoadNext fetches it.
    ''' </summary>
    Private lcNextLink As String = Nothing
    ''' <summary>
    ''' Copied to HttpWebRequest.Timeout, which is measured in milliseconds.
    ''' </summary>
    Private lnTimeout As Integer = 5
    Private WithEvents loBkw As BackgroundWorker
    ''' <summary>
    ''' Read only between pages, so a cancel still keeps the thumbnails of the page already being
    ''' parsed.
    ''' </summary>
    Private llCancelBrowsing As Boolean = False
    ''' <summary>
    ''' Absolute link of the last page fetched during browsing. The pager's next link is compared
    ''' against it to detect the final page.
    ''' </summary>
    Private lcLastLink As String = Nothing

    Private mnStatus As ZIMBIO_STATUS
    Public ReadOnly Property Status() As ZIMBIO_STATUS
        Get
            Return mnStatus
        End Get
    End Property

    ''' <summary>
    ''' SetCurrent sets this from the page's count, and BrowseAlbum adds one for each thumbnail it
    ''' collects.
    ''' </summary>
    Private mnCurrentPicture As Integer
    Public ReadOnly Property CurrentPicture() As Integer
        Get
            Return mnCurrentPicture
        End Get
    End Property

    Private mnTotalPictures As Integer
    Public ReadOnly Property TotalPictures() As Integer
        Get
            Return mnTotalPictures
        End Get
    End Property

    Private mcCurrentLink As String
    Public Property CurrentLink() As String
        Get
            Return mcCurrentLink
        End Get
        Set(ByVal value As String)
            mcCurrentLink = value
        End Set
    End Property

    Private mnCurrentPage As Integer
    Public ReadOnly Property CurrentPage() As Integer
        Get
            Return mnCurrentPage
        End Get
    End Property

    Private mnLastPage As Integer
    Public ReadOnly Property LastPage() As Integer
        Get
            Return mnLastPage
        End Get
    End Property

    Private mcTitle As String
    Public ReadOnly Property Tilte() As String
        Get
            Return mcTitle
        End Get
    End Property

    Private mlBrowsable As Boolean
    Public ReadOnly Property Browsable() As Boolean
        Get
            Return mlBrowsable
        End Get
    End Property
    ''' <summary>
    ''' Replaced with an empty list when browsing starts, then with the full result once the worker
    ''' completes without error.
    ''' </summary>
    Private moListOfLinks As List(Of FrameLink)
    Public ReadOnly Property ListOfLinks() As List(Of FrameLink)
        Get
            Return moListOfLinks
        End Get
    End Property

    ''' <summary>
    ''' Title parsing starts from the placeholder "New Job", which stays when the HTML has no usable
    ''' title element.
    ''' </summary>
    Public Sub New(ByVal tcSource As String, ByVal tnTimeout As Integer)
        lcSource = tcSource
        lnTimeout = tnTimeout
        mcTitle = "New Job"
        SetTitle()
        mlBrowsable = False
        SetCurrent()
    End Sub

    Public Sub New(ByVal tcSource As String, ByVal tnTimeout As Integer, ByVal tcLink As String)
        lcSource = tcSource
        lnTimeout = tnTimeout
        mcTitle = "New Job"
        SetTitle()
        ' VB treats an empty string as equal to Nothing, so an empty link also takes this path.
        If tcLink = Nothing Then
            SetCurrent()
        Else
            ' A link ending in "browse" (any case) marks an album listing: Browsable is set and
            ' the picture fields stay unparsed.
            If tcLink.ToLower.EndsWith("browse") Then
                mlBrowsable = True
            Else
                SetCurrent()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Needs a next link found by an earlier SetCurrent. The fetched HTML replaces lcSource, and
    ''' SetCurrent then refreshes the counts and links.
    ''' </summary>
    Public Sub LoadNext()
        lcSource = GetSource(lcNextLink)
        SetCurrent()
    End Sub

    ''' <summary>
    ''' Parsing starts from the HTML already in lcSource, not from a download of tcPageLink. The
    ''' link is only stored so BrowseAlbum can tell when the pager points back to it. Poll Status
    ''' until it returns to Stopped, then read ListOfLinks.
    ''' </summary>
    Public Sub Browse(ByVal tcPageLink As String)
        mnStatus = ZIMBIO_STATUS.Browsing
        moListOfLinks = New List(Of FrameLink)
        llCancelBrowsing = False
        lcLastLink = tcPageLink
        loBkw = New BackgroundWorker
        loBkw.RunWorkerAsync()
    End Sub

    Public Sub CancelBrowsing()
        llCancelBrowsing = True
    End Sub

    ''' <summary>
    ''' Returns the first text after "url:'" up to the next apostrophe, or an empty string when
    ''' nothing matches.
    ''' </summary>
    Public Shared Function GetLastLink(ByVal tcSource As String) As String
        Dim loMatches As MatchCollection = System.Text.RegularExpressions.Regex.Matches(tcSource, "(?<=url:')[http:][^']*(?=')", Text.RegularExpressions.RegexOptions.IgnoreCase)
        If loMatches.Count > 0 Then
            Return loMatches(0).Value
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Handles the first page of a browse. It also sets LastPage from the pager, then hands later
    ''' pages to the numbered overload.
    ''' </summary>
    Private Function BrowseAlbum() As List(Of FrameLink)
        Dim loListOfLinks As New List(Of FrameLink)
        Dim loMatches As MatchCollection = System.Text.RegularExpressions.Regex.Matches(lcSource, "<div class=""thumbPics"".*\/></a></div>", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim lchref, lcsrc As String
        mnCurrentPage = 0
        ' Each thumbnail block gives a pair: its href with the site prefix added, and its img src
        ' with quotes removed, both with entities decoded.
        For Each loMatch As Match In loMatches.AsParallel.AsOrdered

            lchref = "http://www.zimbio.com" + System.Text.RegularExpressions.Regex.Match(loMatch.Value, "(?<=href="").*(?="">)").Value
            lcsrc = System.Text.RegularExpressions.Regex.Match(loMatch.Value, "(?<=src="").*""").Value.Replace("""", Nothing)
            loListOfLinks.Add(New FrameLink(ReplaceSpecialChars(lchref), ReplaceSpecialChars(lcsrc)))
            mnCurrentPicture += 1
        Next
        If Not llCancelBrowsing Then
            ' verificar se eleuma proxima pagina
            Dim loPaginador As MatchCollection = System.Text.RegularExpressions.Regex.Matches(lcSource, "(?<=<a class=""_c"" href="").*(?="">)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' At least three pager links are needed. The last one is taken as the final page and
            ' the second-to-last as the next page.
            If loPaginador.Count > 2 Then
                SetLastPage(loPaginador(loPaginador.Count - 1))
                Dim lcNextPage As String = loPaginador(loPaginador.Count - 2).Value
                If lcLastLink.ToLower <> ("http://www.zimbio.com" + lcNextPage).ToLower Then
                    ' tem proxima pagina
                    Dim loLastPage As Match = System.Text.RegularExpressions.Regex.Match(lcLastLink, "(?<=Page=).*", Text.RegularExpressions.RegexOptions.IgnoreCase)
                    Dim loNextPage As Match = System.Text.RegularExpressions.Regex.Match(lcNextPage, "(?<=Page=).*", Text.RegularExpressions.RegexOptions.IgnoreCase)
                    ' A start link with no "Page=" parses as "0", so a next link ending in Page=2
                    ' gives 2 > 0 and is fetched. A non-numeric next value makes CInt throw, and
                    ' the worker then reports that error.
                    If CInt(loNextPage.Value) > CInt("0" + loLastPage.Value) Then
                        lcLastLink = "http://www.zimbio.com" + lcNextPage
                        lcSource = GetSource("http://www.zimbio.com" + lcNextPage)
                        Dim loBuffer As List(Of FrameLink) = BrowseAlbum(CInt(loNextPage.Value))
                        If Not loBuffer Is Nothing Then
                            loListOfLinks.AddRange(loBuffer)
                        End If
                    End If
                End If

            End If
        End If
        Return loListOfLinks
    End Function

    ''' <summary>
    ''' Decodes a fixed set of entities in the order shown; any other entity is left as written.
    ''' </summary>
    Private Function ReplaceSpecialChars(ByVal tcString As String) As String
        Dim lcString As String = tcString
        ' VB also treats an empty string as equal to Nothing here, so empty input is returned
        ' unchanged.
        If lcString <> Nothing Then
            lcString = lcString.Replace("&gt;", ">")
            lcString = lcString.Replace("&lt;", "<")
            lcString = lcString.Replace("&quot;", """")
            lcString = lcString.Replace("&apos;", "'")
            ' &amp; is decoded after &lt; and &gt;, so "&amp;lt;" becomes "&lt;" and not "<".
            lcString = lcString.Replace("&amp;", "&")
            lcString = lcString.Replace("&#39;", "'")
        End If
        Return lcString
    End Function

    ''' <summary>
    ''' Same parsing as the first-page overload, with tnPage as the current page number. It recurses
    ''' with tnPage + 1 until the pager's next link repeats the last fetched link or its number is
    ''' not higher.
    ''' </summary>
    Private Function BrowseAlbum(ByVal tnPage As Integer) As List(Of FrameLink)
        Dim loListOfLinks As New List(Of FrameLink)
        Dim loMatches As MatchCollection = System.Text.RegularExpressions.Regex.Matches(lcSource, "<div class=""thumbPics"".*\/></a></div>", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim lchref, lcsrc As String
        mnCurrentPage = tnPage
        For Each loMatch As Match In loMatches.AsParallel.AsOrdered
            lchref = "http://www.zimbio.com" + System.Text.RegularExpressions.Regex.Match(loMatch.Value, "(?<=href="").*(?="">)").Value
            lcsrc = System.Text.RegularExpressions.Regex.Match(loMatch.Value, "(?<=src="").*""").Value.Replace("""", Nothing)
            loListOfLinks.Add(New FrameLink(ReplaceSpecialChars(lchref), ReplaceSpecialChars(lcsrc)))
            mnCurrentPicture += 1
        Next
        If Not llCancelBrowsing Then
            ' verificar se eleuma proxima pagina
            Dim loPaginador As MatchCollection = System.Text.RegularExpressions.Regex.Matches(lcSource, "(?<=<a class=""_c"" href="").*(?="">)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If loPaginador.Count > 2 Then
                Dim lcNextPage As String = loPaginador(loPaginador.Count - 2).Value
                If lcLastLink.ToLower <> ("http://www.zimbio.com" + lcNextPage).ToLower Then
                    ' tem proxima pagina
                    Dim loNextPage As Match = System.Text.RegularExpressions.Regex.Match(lcNextPage, "(?<=Page=).*", Text.RegularExpressions.RegexOptions.IgnoreCase)
                    ' For example, on page 3 a next link with Page=4 gives 4 > 3, so page 4 is
                    ' fetched. A next link with Page=3, or with no number ("0"), ends the
                    ' recursion.
                    If CInt("0" + loNextPage.Value) > tnPage Then
                        lcLastLink = "http://www.zimbio.com" + lcNextPage
                        lcSource = GetSource("http://www.zimbio.com" + lcNextPage)
                        Dim loBuffer As List(Of FrameLink) = BrowseAlbum(tnPage + 1)
                        If Not loBuffer Is Nothing Then
                            loListOfLinks.AddRange(loBuffer)
                        End If
                    End If
                End If

            End If
        End If
        Return loListOfLinks
    End Function

    ''' <summary>
    ''' Takes the digits after "Page="; when there are none, CInt on an empty string throws.
    ''' </summary>
    Private Sub SetLastPage(ByVal tcMatch As Text.RegularExpressions.Match)
        Dim loTemp As Match = System.Text.RegularExpressions.Regex.Match(tcMatch.Value, "(?<=Page=)\d+", Text.RegularExpressions.RegexOptions.IgnoreCase)
        mnLastPage = CInt(loTemp.Value)
    End Sub

    Private Sub SetTitle()
        Dim lnTitlePosition As Integer = lcSource.ToLower.IndexOf("<title>")
        If lnTitlePosition >= 0 Then
            ' Moves past the seven characters of "<title>", so the substring holds only the inner
            ' text.
            lnTitlePosition += 7
            Dim lnEndTitlePosition As Integer = lcSource.ToLower.IndexOf("</title>", lnTitlePosition)
            If lnEndTitlePosition > lnTitlePosition Then
                mcTitle = lcSource.Substring(lnTitlePosition, lnEndTitlePosition - lnTitlePosition)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each value is looked for only when the one before it was found and valid. A page missing
    ''' "curcount:" therefore changes nothing, and a page missing a later marker keeps the values
    ''' set so far.
    ''' </summary>
    Private Sub SetCurrent()
        Dim lnPosicaoAtual As Integer = lcSource.ToLower.IndexOf("curcount:")
        If lnPosicaoAtual >= 0 Then
            lnPosicaoAtual += 9
            Dim lnFimDaStr As Integer = lcSource.ToLower.IndexOf("'", lnPosicaoAtual)
            ' The number runs up to the next apostrophe, so "curCount:7'" gives 7. If an
            ' apostrophe follows the colon straight away, the value is empty and the page is
            ' skipped.
            If lnFimDaStr > lnPosicaoAtual Then
                Dim lcNumero As String = lcSource.Substring(lnPosicaoAtual, lnFimDaStr - lnPosicaoAtual)
                If IsNumeric(lcNumero) Then
                    mnCurrentPicture = CInt(lcNumero)
                    lnPosicaoAtual = lcSource.ToLower.IndexOf("totalcount:")
                    If lnPosicaoAtual >= 0 Then
                        lnPosicaoAtual += 11
                        lnFimDaStr = lcSource.ToLower.IndexOf("'", lnPosicaoAtual)
                        If lnFimDaStr > lnPosicaoAtual Then
                            lcNumero = lcSource.Substring(lnPosicaoAtual, lnFimDaStr - lnPosicaoAtual)
                            If IsNumeric(lcNumero) Then
                                mnTotalPictures = CInt(lcNumero)
                                ' localizar o proximo link
                                lnPosicaoAtual = lcSource.ToLower.IndexOf("<div id=""currentalbum"" class=""_c"">")
                                If lnPosicaoAtual >= 0 Then
                                    ' 34 is the length of the div marker above. The next-link href
                                    ' is the text between the next two quote characters after that
                                    ' marker.
                                    lnPosicaoAtual += 34
                                    lnPosicaoAtual = lcSource.ToLower.IndexOf("""", lnPosicaoAtual)
                                    If lnPosicaoAtual >= 0 Then
                                        lnPosicaoAtual += 1
                                        lnFimDaStr = lcSource.ToLower.IndexOf("""", lnPosicaoAtual)
                                        If lnFimDaStr > lnPosicaoAtual Then
                                            lcNextLink = ("http://www.zimbio.com" + lcSource.Substring(lnPosicaoAtual, lnFimDaStr - lnPosicaoAtual))
                                            lnPosicaoAtual = lcSource.ToLower.IndexOf("currentpic")
                                            If lnPosicaoAtual >= 0 Then
                                                ' Starts 17 characters after where "currentpic"
                                                ' begins, and reads up to the next double quote as
                                                ' the current picture link.
                                                lnPosicaoAtual += 17
                                                lnFimDaStr = lcSource.ToLower.IndexOf("""", lnPosicaoAtual)
                                                If lnFimDaStr > lnPosicaoAtual Then
                                                    mcCurrentLink = lcSource.Substring(lnPosicaoAtual, lnFimDaStr - lnPosicaoAtual)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Function GetSource(ByVal tcLink As String) As String
        Dim loReq As System.Net.HttpWebRequest = System.Net.WebRequest.Create(tcLink)
        ' A timeout or HTTP failure makes GetResponse throw. In Browse the exception ends the
        ' worker and leaves the list as it was.
        loReq.Timeout = lnTimeout
        Using loResp As System.Net.HttpWebResponse = loReq.GetResponse

            Using loStream As System.IO.Stream = loResp.GetResponseStream()
                Using loReader As System.IO.StreamReader = New IO.StreamReader(loStream)
                    GetSource = loReader.ReadToEnd()
                End Using
            End Using

            loResp.Close()
        End Using
    End Function

    ''' <summary>
    ''' Runs on the worker thread. BrowseAlbum uses lcSource as the first page's HTML, so that
    ''' page's HTML must be in lcSource before Browse is called.
    ''' </summary>
    Private Sub loBkw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles loBkw.DoWork
        e.Result = BrowseAlbum()
    End Sub

    Private Sub loBkw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles loBkw.RunWorkerCompleted
        ' After an exception in DoWork, ListOfLinks stays as Browse left it.
        If e.Error Is Nothing Then moListOfLinks = CType(e.Result, List(Of FrameLink))
        ' Status is reset whether the work succeeded or failed, so polling callers always see
        ' browsing end.
        mnStatus = ZIMBIO_STATUS.Stopped
    End Sub
End Class
