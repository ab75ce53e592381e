' Resolves a user link to a direct image URL for hosts without a dedicated grabber. GrabLink
' returns a few link patterns unchanged. Otherwise it strips redirect prefixes, downloads the page
' (timeout given in seconds, converted to milliseconds), follows redirector pages, and hands the
' source to a host-specific parser chosen by URL prefix or source marker, where the first match
' wins. Hosts that match nothing fall into a loop that scans the source for image markers.
' GrabLinkAsync runs the same GrabLink on the inherited worker loBkw and returns the URL through
' e.Result. Failures come back as Nothing with the reason in mcError, and Option Compare Text
' makes this file's = string comparisons case-insensitive.
Option Compare Text

Imports System.Text.RegularExpressions
Imports Obmeto.CommonLib


Partial Public Class Others

#Region " Async Grab "

    Inherits Base
    Implements IDisposable

    ''' <summary>
    ''' Set by Dispose(Boolean), so its cleanup of loBkw runs at most once.
    ''' </summary>
    Private disposedValue As Boolean

    Public Sub New()
        ' Dereferences loBkw, so the worker must already exist when this body runs, since base
        ' construction runs first.
        loBkw.WorkerReportsProgress = True

    End Sub

    ''' <summary>
    ''' Async Image Grabber
    ''' </summary>
    ''' <param name="tcLink">Link to be analyzed</param>
    ''' <param name="tnTimeout">Determine the maximum number of time to retrieve the source code</param>
    ''' <remarks></remarks>
    Public Sub GrabLinkAsync(ByVal tcLink As String, ByVal tnTimeout As Integer, ByVal tlGetTiff As Boolean)
        ' The array order must match the indexes read back in loBkw_DoWork: 0 is the link, 1 the
        ' timeout in seconds, 2 the TIFF flag. Starting a new run while the previous one is still
        ' busy makes RunWorkerAsync throw.
        loBkw.RunWorkerAsync(New Object() {tcLink, tnTimeout, tlGetTiff})
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Whatever GrabLink returns, including Nothing on failure, becomes
    ''' e.Result for the completion handler, and mcError holds the reason.
    ''' </summary>
    Private Sub loBkw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles loBkw.DoWork
        ' The elements of the object array from GrabLinkAsync are converted implicitly, so a
        ' changed order or type there fails here at run time.
        Dim lcLink As String = e.Argument(0)
        Dim lnTimeout As Integer = e.Argument(1)
        Dim llGetTiff As Boolean = e.Argument(2)
        e.Result = GrabLink(lcLink, lnTimeout, llGetTiff)
    End Sub

#End Region

#Region " Sync Grab "

    ''' <summary>
    ''' Flat Grab for any host that does not have a dedicated grabber
    ''' </summary>
    ''' <param name="tcLink">Link to be analyzed</param>
    ''' <param name="tnTimeout">Determine the maximum number of time to retrieve the source code</param>
    ''' <returns></returns>
    Public Function GrabLink(ByVal tcLink As String, ByVal tnTimeout As Integer, ByVal tlGetTiff As Boolean) As String
        Dim lnOpenParenthesis As Integer
        Dim lnCloseParenthesis As Integer
        Dim lnAwaited As Integer

        Dim lcReturn As String = Nothing
        Dim lcSource As String
        Dim lcDomain As String = Nothing
        Dim lcTmp As String
        Dim lcImage As String

        Dim lcFiles As String = ""


        ' Every exception from downloading or parsing, including those thrown inside the host
        ' parsers, is caught below and turned into a Nothing result.
        Try
            If tlGetTiff Then
                lcFiles = "|tif|tiff"
            End If
            ' These two link patterns are treated as direct images and are returned without any
            ' download.
            If tcLink.ToLower.StartsWith("http://www.megapix.com") Or tcLink.ToLower.Contains(".bp.blogspot.com/") Then
                lcReturn = tcLink
            Else
                ' The redirect prefix has to go before the host checks below, or the wrapped
                ' target would never match its own parser.
                tcLink = RemoveNDTS(tcLink)
                If tcLink.ToLower.StartsWith("http://www.lazygirls.info/") Then
                    ' One host is fetched through Webpage instead of GetSource2. Both take the
                    ' timeout in milliseconds, e.g. 30 seconds becomes 30000.
                    Using loWP As New Webpage(tcLink, tnTimeout * 1000)
                        lcSource = loWP.GetSource(tcLink, tnTimeout * 1000)
                    End Using
                Else
                    lcSource = GetSource2(tcLink, tnTimeout * 1000)
                End If

                'linkbucks.com
                If tcLink.ToLower.Trim.EndsWith("linkbucks.com") Or tcLink.ToLower.EndsWith("linkbucks.com/") Or tcLink.ToLower.EndsWith("allanalpass.com") Or tcLink.ToLower.EndsWith("allanalpass.com/") Then
                    tcLink = ExtractFromLinkBucks(lcSource)
                    lcSource = GetSource2(tcLink, tnTimeout * 1000)

                ElseIf tcLink.Trim.ToLower.ToLower.StartsWith("http://www.zimbio.com") Then
                    ' Returns at once, so the no_img message at the end is never set for this
                    ' host, even when the result is empty.
                    Return Zimbio.GetLastLink(lcSource)
                ElseIf tcLink.ToLower.Contains("urlcash.net/") Or tcLink.ToLower.Contains("urlgalleries.net/") Or lcSource.ToLower.Contains("http://go.urlcash.net/click.js") Then
                    tcLink = UrlCash.GetLastLink(lcSource, tlGetTiff)
                    lcSource = GetSource2(tcLink, tnTimeout * 1000)
                End If

                If tcLink.Trim.ToLower.StartsWith("http://www.imdb.") Then
                    lcReturn = IMDB.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://hqimg.com/") Then
                    lcReturn = HQIMG.GetLastLink(lcSource)
                ElseIf lcSource.ToLower.Contains("link rel=""stylesheet"" href=""css/coppermine.css""") Then
                    lcReturn = CopperminePhotoGallery.GetLink(tcLink, lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://www.imagebam.com") Then
                    lcReturn = Imagebam.GetLastLink(lcSource, tlGetTiff)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://imgbox.com") Then
                    lcReturn = Imagebox.GetLastLink(lcSource, tcLink)
                ElseIf tcLink.Trim.ToLower.Contains("cocoimage.com") Then
                    lcReturn = CocoImage.GetLastLink(lcSource, tcLink)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://www.freewallpapersbase.com") And tcLink.Trim.ToLower.EndsWith(".html") Then
                    lcReturn = FreeWallpapersBase.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.Contains("imageupper.com") Then
                    lcReturn = ImageUpper.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://radikal.ru") Then
                    lcReturn = Radikal.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://www.picturescream.com") Then
                    lcReturn = PictureScream.GetLastLink(lcSource, tcLink)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://www.imagesocket.com") Then
                    lcReturn = ImageSocket.GetLastLink(lcSource, tcLink)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://photos.lucywho.com") Then
                    lcReturn = LuckyWho.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://image18.org") Then
                    lcReturn = Image18.GetLastLink(lcSource, tcLink)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://imagetwist.com") Then
                    lcReturn = ImageTwist.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://www.imageporter.com") Then
                    lcReturn = ImagePorter.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://imgchili.com") Then
                    lcReturn = ImgChili.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://bestfreeclip.com") Then
                    lcReturn = BestFreeClip.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://www.imagebax.com") Then
                    lcReturn = ImageBax.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://www.moyophoto.com") Then
                    lcReturn = MoyoPhoto.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://www.alojarfotos.com") Then
                    lcReturn = AlojarFotos.GetLastLink(lcSource)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://www.photo-portfolio.example") Then
                    lcReturn = Muratozkent.GetLastLink(lcSource, tcLink)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://postimage.org/") Then
                    lcReturn = Postimage.GetLastLink(lcSource, tnTimeout * 1000)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://www.loc.gov/") Then
                    lcReturn = LOC.GetLastLink(lcSource, tlGetTiff)
                ElseIf tcLink.Trim.ToLower.Contains(".hotlinkimage.com/") Then
                    lcReturn = HotinkImage.GetLastLink(lcSource, tcLink)
                ElseIf tcLink.Trim.ToLower.StartsWith("http://www.iwm.org.uk/") Then
                    lcReturn = IWM.GetLastLink(lcSource, tlGetTiff)
                ElseIf tcLink.ToLower.Contains("imagevenue.com/") Then
                    lcReturn = Imagevenue.GetLastLink(lcSource, tcLink, tlGetTiff)
                ElseIf tcLink.ToLower.Contains("imagetitan.com/") Then
                    lcReturn = ImageTitan.GetLastLink(lcSource, tcLink, tlGetTiff)
                ElseIf tcLink.ToLower.StartsWith("http://www.lazygirls.info/") Then
                    lcReturn = Lazygirls.GetLastLink(lcSource, tcLink, tnTimeout * 1000)
                ElseIf tcLink.ToLower.StartsWith("http://www.abload.de/") Then
                    lcReturn = Abload.GetLastLink(lcSource)
                ElseIf tcLink.ToLower.StartsWith("http://imgex.net/") Then
                    lcReturn = IMGEX.GetLastLink(lcSource)
                ElseIf tcLink.ToLower.StartsWith("http://wallpaperswide.com") Then
                    lcReturn = Wallpaperswide.GetFinalLink(lcSource, tcLink)
                ElseIf tcLink.ToLower.StartsWith("http://sharenxs.com") Then
                    lcReturn = ShareNX2.GetLastLink(lcSource, tcLink, tnTimeout * 1000)
                ElseIf Wikifeet.IsWikifeet(tcLink) Then
                    lcReturn = tcLink
                Else
                    ' Generic fallback: lnAwaited is both the search position and the loop
                    ' control. Each branch either exits, sets it to -1 or advances it, and a -1
                    ' from any IndexOf ends the loop.
                    lnAwaited = 0
                    Do While lnAwaited >= 0
                        ' Only the first branch uses this position; every other branch overwrites
                        ' lnAwaited with its own search from 0.
                        lnAwaited = lcSource.ToLower.IndexOf("href='http://", lnAwaited)

                        ' Reached only for links with this host name that the prefix test above
                        ' missed. Once no single-quoted href is left, lnAwaited is -1, this test
                        ' fails, and control falls through to the alt= branch below.
                        If lnAwaited >= 0 And UCase(tcLink).Contains(UCase("imagebam.com")) Then
                            lnOpenParenthesis = lnAwaited + 6
                            lnCloseParenthesis = lcSource.ToLower.IndexOf("'", lnOpenParenthesis)
                            If lnCloseParenthesis > lnOpenParenthesis Then
                                lcImage = lcSource.Substring(lnOpenParenthesis, (lnCloseParenthesis - lnOpenParenthesis))
                                ' Only .jpg targets are accepted. Any other href is skipped by
                                ' resuming the search just past its closing quote.
                                If LCase(lcImage).EndsWith(".jpg") Then
                                    ' Count 1 removes only the first amp;, e.g.
                                    ' a=1&amp;b=2&amp;c=3 becomes a=1&b=2&amp;c=3.
                                    lcReturn = Replace(lcImage, "amp;", vbNullString, 1, , 1)
                                    Exit Do
                                Else
                                    lnAwaited = lnCloseParenthesis + 1
                                End If
                            Else
                                ' An href with no closing quote ends the search with no result.
                                lcReturn = Nothing
                                Exit Do

                            End If
                        ElseIf tcLink.StartsWith("http://image.skins.be", StringComparison.OrdinalIgnoreCase) Then
                            lnAwaited = 0
                            lnAwaited = lcSource.ToLower.IndexOf("<meta property=""og:image"" content=", lnAwaited)
                            ' A match at index 0 is treated the same as no match.
                            If lnAwaited > 0 Then
                                ' 35 is the 34 characters of the meta prefix plus the opening
                                ' double quote, so the slice is the URL up to its closing quote.
                                lnOpenParenthesis = lnAwaited + 35
                                lnCloseParenthesis = lcSource.ToLower.IndexOf(Chr(34), lnOpenParenthesis)
                                lcReturn = lcSource.Substring(lnOpenParenthesis, (lnCloseParenthesis - lnOpenParenthesis))
                                lnAwaited = -1
                            End If
                        ElseIf UCase(tcLink).Contains(UCase("turboimagehost.com")) Then
                            lnAwaited = 0
                            ' Looks for an anchor whose href is exactly the site root from
                            ' GetParent and that wraps an img tag. Both the source and the search
                            ' text are lowercased.
                            lnAwaited = lcSource.ToLower.IndexOf("href=""" & Me.GetParent(tcLink).ToLower & """><img src=""", lnAwaited)
                            If lnAwaited > 0 Then
                                lnOpenParenthesis = lnAwaited + 47
                                lnCloseParenthesis = lcSource.ToLower.IndexOf(Chr(34), lnOpenParenthesis)
                                lcReturn = lcSource.Substring(lnOpenParenthesis, (lnCloseParenthesis - lnOpenParenthesis))
                                lnAwaited = -1
                            End If

                        ElseIf UCase(tcLink).Contains(UCase("imagehaven.net")) Then
                            lnAwaited = 0
                            lnAwaited = lcSource.ToLower.IndexOf("src='.", lnAwaited)
                            If lnAwaited > 0 Then
                                ' 6 covers src=' and the leading dot, so src='./img/a.jpg' yields
                                ' /img/a.jpg.
                                lnOpenParenthesis = lnAwaited + 6
                                lnCloseParenthesis = lcSource.ToLower.IndexOf("'", lnOpenParenthesis)
                                lcReturn = lcSource.Substring(lnOpenParenthesis, (lnCloseParenthesis - lnOpenParenthesis))
                                lcDomain = tcLink.Replace("http://", Nothing)
                                lcDomain = lcDomain.Replace("HTTP://", Nothing)
                                lcDomain = Split(lcDomain, "/")(0)
                                lcReturn = "http://" & lcDomain & lcReturn
                                lnAwaited = -1
                            End If

                        Else
                            lnAwaited = 0
                            ' Default case: the value of the first alt attribute is treated as a
                            ' path on the link's host.
                            lnAwaited = lcSource.ToLower.IndexOf("alt=", lnAwaited)
                            If lnAwaited > 0 Then
                                ' 5 skips alt= and an opening double quote. A value in single
                                ' quotes would be read up to the next double quote instead.
                                lnOpenParenthesis = lnAwaited + 5
                                lnCloseParenthesis = lcSource.ToLower.IndexOf(Chr(34), lnOpenParenthesis)
                                If lnCloseParenthesis > lnOpenParenthesis Then
                                    lcTmp = lcSource.Substring(lnOpenParenthesis, (lnCloseParenthesis - lnOpenParenthesis))
                                    lcDomain = tcLink.Replace("http://", Nothing)
                                    lcDomain = lcDomain.Replace("HTTP://", Nothing)
                                    lcDomain = Split(lcDomain, "/")(0)
                                    If Not lcTmp.EndsWith("/") Then
                                        lcReturn = "http://" & lcDomain & "/" & lcTmp
                                    End If

                                End If
                                ' Only the first alt attribute is tried, and the loop ends whether
                                ' or not it produced a URL.
                                lnAwaited = -1
                            Else
                                lnAwaited = 0

                                ' With no alt attribute, a page that reports the image as missing
                                ' ends the loop. If that phrase is absent too, IndexOf gives -1
                                ' and the loop also ends.
                                lnAwaited = lcSource.ToLower.IndexOf("this image does not exist on this server", lnAwaited)

                                If lnAwaited > 0 Then
                                    Exit Do
                                End If

                            End If
                        End If
                    Loop

                End If


            End If

            ' Nothing and the empty string compare equal here. An empty string from a parser
            ' therefore also records no_img, but that empty string is still what gets returned.
            If lcReturn = Nothing Then
                mcError = SharedClass.GetStringValue("no_img")
            End If

            Return lcReturn
        Catch loEx As Exception
            ' Any failure yields Nothing, with the exception text in mcError for the caller.
            lcReturn = Nothing
            mcError = loEx.Message
            Return lcReturn
        End Try

    End Function

    Private Function RemoveNDTS(ByVal tcLink As String) As String
        If tcLink.Trim.ToLower.StartsWith("http://ndtsventures.com") Then
            tcLink = Regex.Replace(tcLink, "http:\/\/ndtsventures.com\/linksafe.php\?u=", "", RegexOptions.IgnoreCase)
            tcLink = Regex.Replace(tcLink, "%3A", ":", RegexOptions.IgnoreCase)
        End If

        Return tcLink
    End Function

    ''' <summary>
    ''' TGP only has one post and if the user provides a link with a specific post, the next lines will update the source of post to that specific post
    ''' </summary>
    ''' <param name="tcMainPage">Link provided by the user</param>
    ''' <param name="tcSource">Current source</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSinglePost(ByVal tcMainPage As String, ByVal tcSource As String) As String
        ' Falls back to the whole source when the link has no trailing #post anchor or the post
        ' markers are not found.
        Dim loReturn As String = tcSource
        Dim loMatch As Match = Regex.Match(tcMainPage, "#post\d*$", RegexOptions.IgnoreCase)
        If loMatch.Success Then
            ' The anchor's digits become N, and the pattern takes everything between
            ' "post_message_N" and "progress_N"; e.g. #post123 uses post_message_123. The .* is
            ' greedy and Singleline lets it cross lines, so the capture runs to the last
            ' progress_N. An anchor of just #post gives an empty N.
            Dim lcPattern As String = String.Format("(?<=""post_message_{0}"").*(?=""progress_{0}"")", loMatch.Value.ToLower.Replace("#post", ""))
            Dim loMatch2 As Match = Regex.Match(tcSource, lcPattern, RegexOptions.Singleline)
            If loMatch2.Success Then
                loReturn = loMatch2.Value
            End If
        End If

        Return loReturn
    End Function

    Private Function GetParent(ByVal tcLink As String) As String
        Dim lcReturn As String = Nothing
        Dim lcDomain As String = Nothing
        Dim lcSplit() As String = Nothing

        lcDomain = tcLink.Replace("http://", Nothing)
        lcDomain = lcDomain.Replace("HTTP://", Nothing)
        lcSplit = Split(lcDomain, "/")
        lcReturn = "http://" & lcSplit(0)
        Return lcReturn

    End Function

    ''' <summary>
    ''' Downloads the page as a string, using a client built with the millisecond timeout and
    ''' disposed after each call. Errors propagate to the Catch in GrabLink.
    ''' </summary>
    Private Function GetSource2(ByVal tcLink As String, ByVal tnTimeout As Integer) As String
        Using loE As New ExtendedWebClient(tnTimeout)
            Return loE.DownloadString(tcLink)
        End Using
    End Function

#End Region

#Region " IDisposable "

    ''' <summary>
    ''' An explicit Dispose only drops the worker reference; a call with disposing False changes
    ''' nothing except the flag.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                loBkw = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


End Class
