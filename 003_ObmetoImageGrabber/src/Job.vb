' Represents one image-grabbing job: a page address whose image links are found, listed, given
' thumbnails and downloaded. LoadMainPage and LoadThumbs set an action and start the background
' worker, and DoWork dispatches on that action. For a page load, LoadLinks fetches the source,
' tries host-specific extractors or the generic regex scan in GetLinks, and follows next-page
' links recursively, adding image links to the photo collection. Progress crosses from the worker
' as MIG_Satus objects through ReportProgress into ProgressChanged, which raises the public
' events. Downloads are driven by photo collection events: each finished image refills the
' concurrent download slots and then calls CheckJobStatus. The lbCancel flag is shared by every
' loop, and Option Compare Text makes each = and <> string test in the file case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports Obmeto.CommonLib
Imports Obmeto.ImageGrabber.Hosts.Base

''' <summary>
''' Marked serializable, but the background worker field below carries NonSerialized, so it is not
''' part of the serialized form.
''' </summary>
<Serializable()>
Public Class Job
    Implements IDisposable

#Region " Enums "
    ''' <summary>
    ''' Job lifecycle as callers see it. SetDefaults starts a job at Waiting, and a page load moves
    ''' it to LoadingLinks and then to Ready or WithError. LoadThumbs uses LoadingThumbs, and both
    ''' download methods use Downloading. Waiting is pinned to 99, so its stored value is not tied
    ''' to its position in the list.
    ''' </summary>
    Public Enum MIG_Status
        Ready
        LoadingPage
        LoadingLinks
        Downloading
        WithError
        LoadingThumbs
        Waiting = 99
    End Enum

    ''' <summary>
    ''' Chooses what the worker and the download callbacks do. DoWork handles only LoadMainPage and
    ''' LoadThumbs, while Download and DownloadAll are tested in _ImageDownloaded and CheckJobStatus
    ''' to decide refills and completion.
    ''' </summary>
    Public Enum MIG_Action
        LoadMainPage
        Download
        LoadThumbs
        DownloadAll
    End Enum
#End Region

#Region " Properties "
    Public Property GroupBy As CurrentAppSettings.MIG_GroupBy
        Get
            Return mnGroupBy
        End Get
        Set(tnValue As CurrentAppSettings.MIG_GroupBy)
            mnGroupBy = tnValue
        End Set
    End Property

    ''' <summary>
    ''' Holds either the last exception message caught while loading links or the localized cancel
    ''' text. On a failed page load, RunWorkerCompleted copies it into the status description.
    ''' </summary>
    Public ReadOnly Property [Error] As String
        Get
            Return mcError
        End Get
    End Property

    Public ReadOnly Property ThumbsLoaded As Boolean
        Get
            Return mbThumbsLoaded
        End Get
    End Property

    ''' <summary>
    ''' Random GUID text set once in SetDefaults. Every event the job raises passes it, so listeners
    ''' handling several jobs can tell which one spoke.
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            Return mcKey
        End Get
    End Property

    Public Property StatusDescription As String
        Get
            Return mcStatusDescription
        End Get
        Set(tcValue As String)
            mcStatusDescription = tcValue
        End Set
    End Property

    ''' <summary>
    ''' Written by ProgressChanged while links or thumbnails load, and by _ImageDownloaded during
    ''' downloads, so its meaning follows the current action.
    ''' </summary>
    Public ReadOnly Property Percent As Double
        Get
            Return mnPercent
        End Get
    End Property

    Public ReadOnly Property PhotoList As PhotoCollection(Of Photo)
        Get
            Return moPhotoList
        End Get
    End Property

    Public Property MainPage As String
        Get
            Return mcMainPage
        End Get
        Set(tcValue As String)
            mcMainPage = tcValue
        End Set
    End Property

    Public Property JobName As String
        Get
            Return mcName
        End Get
        Set(tcValue As String)
            ' Under VB string comparison, Nothing and an empty string both equal Nothing, so
            ' either leaves the current name untouched. Any other value is URL-decoded first, then
            ' cleaned of special characters and normalized as a file name, so "A%20B" is decoded
            ' to "A B" before cleaning.
            If Not tcValue = Nothing Then
                mcName = SharedClass.NormalizeFullFileName(SharedClass.ReplaceSpecialChars(HttpUtility.UrlDecode(tcValue)))
            End If
        End Set
    End Property

    Public ReadOnly Property Status As MIG_Status
        Get
            Return mnStatus
        End Get
    End Property

    Private ReadOnly Property Action As MIG_Action
        Get
            Return mnAction
        End Get
    End Property

    Public Property Destination As String
        Get
            ' An empty or unset destination falls back to the default folder from the settings on
            ' every read, and the fallback is stored.
            If mcDestination = "" Then
                mcDestination = loProp.DefaultDestinationFolder
            End If

            Return mcDestination
        End Get
        Set(tcValue As String)
            mcDestination = tcValue
        End Set
    End Property

    Public Property Tag As String
        Get
            Return mcTag
        End Get
        Set(tcValue As String)
            ' Unlike JobName, there is no guard here: any value, including an empty one, is
            ' decoded, cleaned and stored.
            mcTag = SharedClass.ReplaceSpecialChars(HttpUtility.UrlDecode(tcValue))
        End Set
    End Property

    Public Property AutoTag As Boolean
        Get
            Return mbAutoTag
        End Get
        Set(tbValue As Boolean)
            mbAutoTag = tbValue
        End Set
    End Property

    Public ReadOnly Property IgnoreList As List(Of IgnoreItem)
        Get
            Return moIgnoreList
        End Get
    End Property

    Public Property Rename As Boolean
        Get
            Return mbRename
        End Get
        Set(tbValue As Boolean)
            mbRename = tbValue
        End Set
    End Property

    Public Property NewName As String
        Get
            Return mcNewName
        End Get
        Set(tcValue As String)
            mcNewName = tcValue
        End Set
    End Property

    Public Property DoExploratory As Boolean
        Get
            Return mlDoExploratory
        End Get
        Set(tlValue As Boolean)
            mlDoExploratory = tlValue
        End Set
    End Property

    ''' <summary>
    ''' The site icon loaded by GetIconLink. It stays Nothing when both the favicon request and the
    ''' shortcut-icon fallback fail.
    ''' </summary>
    Public ReadOnly Property WebImage As Image
        Get
            Return moWebIcon
        End Get
    End Property

    Public ReadOnly Property ScreenShot As Bitmap
        Get
            ' Falls back to the placeholder resource whenever no screenshot has arrived yet.
            If moScreenshot Is Nothing Then
                moScreenshot = My.Resources.Top38
            End If

            Return moScreenshot
        End Get
    End Property

    ''' <summary>
    ''' A one-shot flag. The Finally block of LoadLinks sets it back to False after every main-page
    ''' load, so it must be set again before each LoadMainPage. It also forces the job name to be
    ''' re-read from the page title.
    ''' </summary>
    Public Property LoadThroughIE As Boolean

    ''' <summary>
    ''' Stored by DownloadAllImages and passed to each photo's LoadFinalLinkAsync, including the
    ''' photos started later by _ImageDownloaded.
    ''' </summary>
    Public Property GetTiff As Boolean = False
#End Region

#Region " Internal Variables "
    ''' <summary>
    ''' Excluded from serialization. Because it is declared WithEvents, the Handles clauses below
    ''' follow whatever instance is assigned, including the replacement that Cancel creates.
    ''' </summary>
    <NonSerialized>
    Private WithEvents loBkw As New BackgroundWorker

    ''' <summary>
    ''' Timeout in seconds, replaced from settings in SetDefaults. It is multiplied by 1000 wherever
    ''' a web call expects milliseconds.
    ''' </summary>
    Private lnTimeout As Integer = 10
    ''' <summary>
    ''' Cooperative cancel flag, read by the extractor loops, the thumbnail loop and the host
    ''' browsing loops. Cancel sets it; the start methods and RunWorkerCompleted clear it.
    ''' </summary>
    Private lbCancel As Boolean
    ''' <summary>
    ''' Upper bound on photos downloading at once during DownloadAll. It is used both for the first
    ''' batch and for each refill in _ImageDownloaded.
    ''' </summary>
    Private lnMaxDownloads As Integer = 5
    ''' <summary>
    ''' Denominator for the download percent. DownloadAllImages and DownloadImage set it to the
    ''' photo count.
    ''' </summary>
    Private lnTotalPhotos As Integer
    ''' <summary>
    ''' Counts only successful downloads, so failures never advance the download percent.
    ''' </summary>
    Private lnCurPhoto As Integer

    ''' <summary>
    ''' Replaced by the constructor argument. The instance created here is only an initial value.
    ''' </summary>
    Private loProp As New CurrentAppSettings

    ''' <summary>
    ''' Used only to capture the page screenshot. It is declared WithEvents so that its
    ''' ScreenshotLoaded event reaches the handler at the end of the class.
    ''' </summary>
    Private WithEvents loWebpage As Webpage

    ''' <summary>
    ''' Pipe-separated substrings added to the ignore expressions when FilterUnrelated is on.
    ''' CheckIgnore rejects any link that contains one of them.
    ''' </summary>
    Private Const ccAutoIgnore As String = "showthread.php|newreply.php|post-edit.g|help/show_article?rssavailable|javascript://|logo.css"
    ''' <summary>
    ''' CheckClass tests whether this text contains the element's class name, which is a substring
    ''' test. So "edit" or "quick" are ignored just like the full name.
    ''' </summary>
    Private Const ccHTMLElementClassIgnore As String = "quickedit"

#End Region


#Region " Delegates, Events "
    ''' <summary>
    ''' StatusUpdated, TitleChanged, TimeOut and the worker's ThumbLoaded come from ProgressChanged.
    ''' ImageDownloaded, ImageDownloadStatus and JobDownloaded come from photo collection callbacks
    ''' or the download methods.
    ''' </summary>
    Public Event StatusUpdated(tcKey As String, tcDescription As String, tnPercent As Integer)
    Public Event MainPageLoaded(tcKey As String, tcTitle As String, tbSuccess As Boolean)
    Public Event TitleChanged(tcKey As String, tcTitle As String)
    Public Event TimeOut(tcKey As String)
    Public Event ThumbLoaded(tnIndex As Integer, tcKey As String)
    Public Event ImageDownloaded(tnIndex As Integer, tcKey As String, tcPath As String, tbSuccess As Boolean)
    Public Event ImageDownloadStatus(tnIndex As Integer, tcKey As String, tcDescription As String)
    Public Event JobDownloaded(tcKey As String)
    Public Event Canceled(tcKey As String)
    Public Event ScreenshotLoaded(tcKey As String)
#End Region


#Region " Global Variables "
    Private mnGroupBy As CurrentAppSettings.MIG_GroupBy
    Private mcError As String
    Private mbThumbsLoaded As Boolean
    Private mcKey As String
    Private mcStatusDescription As String
    Private mnPercent As Double
    ''' <summary>
    ''' Declared WithEvents so that FinalLinkLoaded, ImageDownloaded, StatusUpdated and ThumbLoaded
    ''' from the collection reach the handlers in the Photo Events region.
    ''' </summary>
    Private WithEvents moPhotoList As PhotoCollection(Of Photo)
    Private mcMainPage As String
    Private mcName As String
    Private mnStatus As MIG_Status
    Private mnAction As MIG_Action
    Private mcDestination As String
    Private mcTag As String

    Private mbAutoTag As Boolean
    ''' <summary>
    ''' Record of every rejected link with its reason, page source and thumbnail address.
    ''' ControlIgnored later reconciles the photo list against it, and RunWorkerCompleted reports
    ''' its count.
    ''' </summary>
    Private moIgnoreList As New List(Of IgnoreItem)
    Private mbRename As Boolean
    Private mcNewName As String
    Private mlDoExploratory As Boolean

    Private moWebIcon As Image
    ''' <summary>
    ''' Starts as the placeholder resource, so ScreenShot has an image before any capture finishes.
    ''' </summary>
    Private moScreenshot As Bitmap = My.Resources.Top38
#End Region


#Region " Constructors "
    ''' <summary>
    ''' Keeps the settings object and lets SetDefaults copy the values the job needs. With this
    ''' constructor, MainPage must be set before LoadMainPage.
    ''' </summary>
    Public Sub New(ByRef toProperties As CurrentAppSettings)
        loProp = toProperties

        SetDefaults()
    End Sub

    ''' <summary>
    ''' Same as the other constructor, but the page address is given up front.
    ''' </summary>
    Public Sub New(tcMainPage As String, ByRef toProperties As CurrentAppSettings)
        mcMainPage = tcMainPage
        loProp = toProperties

        SetDefaults()
    End Sub

    ''' <summary>
    ''' Must run before anything else uses the job. It builds the photo collection from the timeout,
    ''' naming and retry settings, and turns on progress reporting, which ReportProgress needs or it
    ''' throws. It gives the job a fresh key and the Waiting status. The remaining values are
    ''' copied, so later edits to those settings do not reach an existing job, while values read
    ''' through loProp during loading still do.
    ''' </summary>
    Private Sub SetDefaults()
        moPhotoList = New PhotoCollection(Of Photo)(loProp.Timeout, loProp.SetPicasaTitleAsName, loProp.ConnectionTries)
        loBkw.WorkerReportsProgress = True

        mcKey = Guid.NewGuid.ToString
        mnStatus = MIG_Status.Waiting
        lnTimeout = loProp.Timeout
        lnMaxDownloads = loProp.MaxDownloadImages
        mbAutoTag = loProp.Autotag
        mnGroupBy = loProp.GroupBy
        mbRename = loProp.RenameImages
        mcNewName = SharedClass.NormalizeFullFileName(loProp.DefaultName)
        mcDestination = loProp.DefaultDestinationFolder
    End Sub

#End Region


#Region " Public Functions "
    ''' <summary>
    ''' Resets cancellation and sets the action before starting the worker, because DoWork reads
    ''' Action to decide what to run. If the worker is still busy, no new run starts, although
    ''' mnAction has already been overwritten.
    ''' </summary>
    Public Sub LoadMainPage()
        lbCancel = False
        mnAction = MIG_Action.LoadMainPage

        If moScreenshot Is Nothing Then
            moScreenshot = My.Resources.Top38
        End If

        ' The screenshot is requested asynchronously, alongside the worker. Any earlier Webpage is
        ' disposed first so only one capture stays bound to the handler.
        If loProp.ShowScreenShot Then
            If loWebpage IsNot Nothing Then loWebpage.Dispose()
            loWebpage = New Webpage(mcMainPage, loProp.Timeout * 1000)
            loWebpage.GetScreenshotAsync(New Size(51, 38))
        End If

        If Not loBkw.IsBusy Then loBkw.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Returns the value of the nearest match that starts before tnIndex, or Nothing if there is
    ''' none. For matches at 10, 40 and 90 with tnIndex 60, the matches at 10 and 40 qualify and the
    ''' one at 40 is returned.
    ''' </summary>
    Private Function GetMatchValueByIndex(toMatchCollection As MatchCollection, tnIndex As Integer) As String
        Dim loResult As List(Of Match)

        loResult = (From M As Match In toMatchCollection
                    Where M.Index < tnIndex
                    Order By M.Index Descending
                    Select M).ToList()

        If loResult.Count > 0 Then
            Return loResult(0).Value
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the value of the last match strictly between the two positions, or Nothing. For
    ''' hrefs at 100, 250 and 400, a previous image at 200 and the current image at 450, the result
    ''' is the href at 400. With the previous image at 420 instead, nothing qualifies. GetLinks uses
    ''' this to pair each image with the link just before it.
    ''' </summary>
    Private Function GetMatchValueBetweenIndexes(toMatchCollection As MatchCollection, tnInitialIndex As Integer, tnEndIndex As Integer) As String
        Dim loResult As List(Of Match)

        loResult = (From M As Match In toMatchCollection
                    Where M.Index > tnInitialIndex And M.Index < tnEndIndex
                    Order By M.Index Descending
                    Select M).ToList()

        If loResult.Count > 0 Then
            Return loResult(0).Value
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Finds image links in a page source. It picks href and image patterns by host, then walks the
    ''' images in page order, pairing each with the nearest href since the previous image. Relative
    ''' addresses are resolved against the main page, and each pair is filtered by extension and by
    ''' CheckIgnore before being added to the photo list. Progress is reported at most about every
    ''' 300 ms.
    ''' </summary>
    Private Sub GetLinks(tcSource As String)
        Dim loLinks As MatchCollection
        Dim loImgs As MatchCollection
        Dim loLink As Match
        Dim loStatus As New MIG_Satus
        Dim lnCount As Integer = 0
        Dim loWatch As New Stopwatch
        Dim lcTempLink As String = Nothing
        Dim lcLastLink As String = Nothing
        Dim lnCurrentThumb As Integer = 0
        Dim lbUseThumb As Boolean = False
        Dim lcDomainCurrent As String = ""

        loWatch.Start()

        If mcMainPage.ToLower.StartsWith("http://www.facebook.com/") Then
            ' Line feeds are removed before matching for this host.
            tcSource = tcSource.Replace(vbLf, "")
            loLinks = Regex.Matches(tcSource, "(?<=href="")[^"",][0-9a-zA-Z#:\/\=\.\-_?%&+;]*(?="")", RegexOptions.IgnoreCase)
            loImgs = Regex.Matches(tcSource, "(?<=background-image: url\()http[^""][0-9a-zA-Z#:\/\=\.\-_?%&+;,@]*[(.jpg)(.jpeg)(.bmp)(.png)(.tiff)(.tif)(.gif)](?=\))|(?<=background-image: url\("")http[^""][0-9a-zA-Z#:\/\=\.\-_?%&+;,@]*[(.jpg)(.jpeg)(.bmp)(.png)(.tiff)(.tif)(.gif)](?="")", RegexOptions.IgnoreCase)
        ElseIf mcMainPage.ToLower.StartsWith("http://hqimg.com/") Then
            loLinks = Hosts.HQIMG.GetHRef(tcSource)
            loImgs = Hosts.HQIMG.GetSrc(tcSource)
        ElseIf tcSource.ToLower.Contains("link rel=""stylesheet"" href=""css/coppermine.css""") Then
            loLinks = Hosts.CopperminePhotoGallery2.GetHREF(tcSource)
            loImgs = Hosts.CopperminePhotoGallery2.GetSRC(tcSource)
            lcDomainCurrent = Hosts.CopperminePhotoGallery2.GetDomainCurrent(mcMainPage)
        ElseIf mcMainPage.ToLower.Contains("www.loc.gov/") Then
            ' When TIFF downloads are wanted, hrefs ending in .tif are tried first, then ones
            ' ending in v.jpg, and finally ones ending in r.jpg. The thumbnails for this host are
            ' hrefs ending in _150px.jpg.
            If loProp.DowanloadTIFF Then
                loLinks = Regex.Matches(tcSource, "(?<=href="")[^""]*\.loc\.gov\/[^""]*\.tif(?="")", RegexOptions.IgnoreCase)

                If loLinks.Count = 0 Then loLinks = Regex.Matches(tcSource, "(?<=href="")[^""]*\.loc\.gov\/[^""]*v.jpg(?="")", RegexOptions.IgnoreCase)
            Else
                loLinks = Regex.Matches(tcSource, "(?<=href="")[^""]*\.loc\.gov\/[^""]*v.jpg(?="")", RegexOptions.IgnoreCase)
            End If

            If loLinks.Count = 0 Then loLinks = Regex.Matches(tcSource, "(?<=href="")[^""]*\.loc\.gov\/[^""]*r.jpg(?="")", RegexOptions.IgnoreCase)

            loImgs = Regex.Matches(tcSource, "(?<=href="")[^""]*\.loc\.gov\/[^""]*_150px.jpg(?="")", RegexOptions.IgnoreCase)
        Else
            ' Generic case: every href value, in either double or single quotes, is a candidate
            ' link.
            loLinks = Regex.Matches(tcSource, "(?<=href="")[^""]*(?="")|(?<=href=')[^']*(?=')", RegexOptions.IgnoreCase)

            ' Accepted image sources are absolute http addresses, sources following a "cimg"
            ' marker, root-relative paths, and single-quoted values. Each must end in an image
            ' extension.
            Dim lcRegExp As String = "(?<=src="")http[^""]*(jpg|jpeg|bmp|png|tif|tiff|gif)(?="")|(?<=""cimg"" src="")[^""]*(jpg|jpeg|bmp|png|tif|tiff|gif)(?="")|(?<=src="")/[^""]*(jpg|jpeg|bmp|png|tif|tiff|gif)(?="")|(?<=src=')[^']*[jpg|png](?=')"
            ' With FilterUnrelated off, any double-quoted src ending in an image extension is also
            ' taken, including relative ones.
            If Not loProp.FilterUnrelated Then
                lcRegExp += "|(?<=src="")[^""]*(jpg|jpeg|bmp|png|tif|tiff|gif)(?="")"
            End If

            loImgs = Regex.Matches(tcSource, lcRegExp, RegexOptions.IgnoreCase)
        End If

        ' AsOrdered keeps enumeration in source order, and the loop body itself runs one item at a
        ' time on the worker thread. That order matters because lnCurrentThumb must only move
        ' forward through the page.
        For Each loLink In loImgs.AsParallel.AsOrdered
            If lbCancel Then
                Exit For
            Else
                lnCount += 1

                lcTempLink = SharedClass.ReplaceSpecialChars(loLink.Value)
                ' The link for this image is the last href between the previous image and this
                ' one, so links belonging to earlier images are not reused.
                lcLastLink = SharedClass.ReplaceSpecialChars(GetMatchValueBetweenIndexes(loLinks, lnCurrentThumb, loLink.Index))

                If mcMainPage.ToLower.StartsWith("http://hqimg.com/") Then
                    ' For this host, the thumbnail's query string is rewritten so that the
                    ' original size is requested.
                    lcLastLink = lcLastLink.Replace("&size=resize&fromthumbnail=true", "&size=original")
                ElseIf mcMainPage.ToLower.Contains("www.loc.gov/") Then
                    ' For this host the full link is the first href after the image, not the one
                    ' before it. With none, the image is its own link.
                    lcLastLink = (From MH As Match In loLinks Where MH.Index > loLink.Index).FirstOrDefault?.Value
                End If

                ' Moving the window start here means the next image only considers hrefs after
                ' this one.
                lnCurrentThumb = loLink.Index

                ' With no link found, the image address stands in as its own link, and UseThumb
                ' marks the photo to be fetched from that address.
                If lcLastLink = Nothing Then
                    lcLastLink = lcTempLink

                    lbUseThumb = True
                Else
                    lbUseThumb = False
                End If

                If Not lcLastLink = Nothing And Not lcTempLink = Nothing Then
                    ' Only the image address's extension is checked; the paired link may point to
                    ' a page.
                    If CheckExtension(lcTempLink) Then
                        If Not (lcLastLink.ToLower.StartsWith("http://") Or lcLastLink.ToLower.StartsWith("https://")) Then
                            If mcMainPage.ToLower.EndsWith("index.html") Then
                                lcLastLink = mcMainPage.Replace("index.html", lcLastLink)
                            Else
                                lcLastLink = GetDomain(mcMainPage, Not lcLastLink.StartsWith("/"), lcDomainCurrent) + lcLastLink
                            End If

                            ' When the image is its own link, the resolved address is copied back
                            ' so both fields agree.
                            If lbUseThumb Then lcTempLink = lcLastLink
                        End If

                        ' The thumbnail is resolved on its own only when it differs from the link,
                        ' since otherwise the copy above has already covered it.
                        If Not (lcTempLink.ToLower.StartsWith("http://") Or lcTempLink.ToLower.StartsWith("https://")) And Not lbUseThumb Then
                            If mcMainPage.ToLower.EndsWith("index.html") Then
                                lcTempLink = mcMainPage.Replace("index.html", lcTempLink)
                            Else
                                lcTempLink = GetDomain(mcMainPage, Not lcTempLink.StartsWith("/"), lcDomainCurrent) + lcTempLink
                            End If
                        End If

                        If CheckIgnore(lcLastLink, tcSource, lcTempLink) Then
                            Dim lcKey As Guid = Guid.NewGuid
                            Dim lnIndex As Integer

                            ' Only a non-negative index from Add is used to set further photo
                            ' fields.
                            lnIndex = moPhotoList.Add(lcKey.ToString, tcSource, lcLastLink, lcTempLink)
                            If lnIndex >= 0 Then
                                moPhotoList.Item(lnIndex).Thumbnail = lcTempLink
                                moPhotoList.Item(lnIndex).UseThumb = lbUseThumb

                                ' Per-host naming. One host derives the name from the thumbnail
                                ' address, and another records the full link as the final link and
                                ' takes the name from the page.
                                If mcMainPage.ToLower.StartsWith("http://hqimg.com/") Then
                                    moPhotoList.Item(lnIndex).Name = Hosts.HQIMG.GetName(lcTempLink)
                                ElseIf mcMainPage.ToLower.Contains("www.loc.gov/") Then
                                    moPhotoList.Item(lnIndex).FinalLink = lcLastLink
                                    moPhotoList.Item(lnIndex).Name = Hosts.LOC.GetName(tcSource, lcLastLink)
                                End If
                            End If
                        End If
                    End If

                    lcLastLink = Nothing
                    lcTempLink = Nothing
                End If

                ' Throttles reporting to roughly one status every 300 ms. The percent is the
                ' number of images processed so far over all image matches.
                If loWatch.ElapsedMilliseconds > 300 Then
                    loWatch.Stop()
                    loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("loading_imgs"), lnCount, loImgs.Count)
                    loBkw.ReportProgress(loStatus.Percent, loStatus)
                    loWatch.Reset()
                    loWatch.Start()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits adjacent anchors onto separate lines and then takes every quoted value following a ["
    ''' pair. Each value serves as both link and thumbnail after the extension and ignore checks.
    ''' Without AsOrdered, values can be visited in any order, so photo order may differ from page
    ''' order.
    ''' </summary>
    Private Sub GetLinksFromGooglePlus(tcSource As String)
        Dim loLinks As MatchCollection
        Dim loLink As Match
        Dim loStatus As New MIG_Satus
        Dim lnCount As Integer = 0
        Dim loWatch As New Stopwatch
        Dim lcLastLink As String

        loWatch.Start()

        tcSource = tcSource.Replace("</a>  <a", String.Format("</a>{0}<a", vbLf))
        tcSource = tcSource.Replace("</a> <a", String.Format("</a>{0}<a", vbLf))
        tcSource = tcSource.Replace("</a><a", String.Format("</a>{0}<a", vbLf))
        tcSource = tcSource.Replace("</a><p><a", String.Format("</a>{0}<a", vbLf))
        tcSource = tcSource.Replace("</a></p></div>", String.Format("</a>{0}</div>", vbLf))
        loLinks = Regex.Matches(tcSource, "(?<=\["")[^"",][0-9a-zA-Z#:\/\=\.\-_?%&+;]*(?="")", RegexOptions.IgnoreCase)

        For Each loLink In loLinks.AsParallel
            If lbCancel Then
                Exit For
            Else
                lnCount += 1

                lcLastLink = SharedClass.ReplaceSpecialChars(loLink.Value)

                If CheckExtension(lcLastLink) Then
                    If CheckIgnore(lcLastLink, tcSource, lcLastLink) Then
                        Dim lcKey As Guid = Guid.NewGuid
                        Dim lnIndex As Integer

                        lnIndex = moPhotoList.Add(lcKey.ToString, tcSource, lcLastLink, lcLastLink)

                        If lnIndex >= 0 Then moPhotoList.Item(lnIndex).Thumbnail = lcLastLink
                    End If
                End If

                If loWatch.ElapsedMilliseconds > 300 Then
                    loWatch.Stop()
                    loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("loading_imgs"), lnCount, loLinks.Count)
                    loBkw.ReportProgress(loStatus.Percent, loStatus)
                    loWatch.Reset()
                    loWatch.Start()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads a gallery name from the page and uses it for the job name and tag. The link pattern
    ''' yields three kinds of values, which a three-step state machine assembles as post id, image
    ''' address and title. This relies on each item's three values appearing in that order; one
    ''' missing value shifts every later group.
    ''' </summary>
    Private Sub GetLinksFromMegapix_TEMP(tcSource As String)
        Dim lcLinky As String
        Dim loName As Match
        Dim loLinks As MatchCollection
        Dim loLink As Match
        Dim loStatus As New MIG_Satus
        Dim lnTotalImages As Integer = 0
        Dim lnCurImage As Integer = 0
        Dim loWatch As New Stopwatch
        Dim lcSource As String = tcSource
        Dim lcPostLink As String = Nothing
        Dim lcImageLink As String = Nothing
        Dim lcImageName As String = Nothing
        Dim lnStep As Integer = 1

        loWatch.Start()

        loName = Regex.Match(lcSource, "(?<=,name:deURI\(')[^']*(?=')", RegexOptions.IgnoreCase)

        If loName.Success Then
            mcName = SharedClass.NormalizeFullFileName(SharedClass.ReplaceSpecialChars(HttpUtility.UrlDecode(loName.Value.Trim)).Trim)
            mcTag = String.Format("MEGAPIX - {0}", mcName)

            If loProp.DetectTitle Then DetectTitle()
        End If

        loLinks = Regex.Matches(lcSource, "(?<=\{""id"":"")[0-9a-zA-Z#:\/\=\.\-_?%&+;\\]*(?="")|(?<=""TU"":"")[0-9a-zA-Z#:\/\=\.\-_?%&+;\\]*(?="",""TUs"":\{""1"")|(?<=""title_rep"":"")[^""]*(?="")", RegexOptions.IgnoreCase)
        lnTotalImages = loLinks.Count

        For Each loLink In loLinks
            lcLinky = loLink.Value.Replace("\/", "/")

            Select Case lnStep
                Case 1
                    lcPostLink = String.Format("http://www.megapix.com/?p={0}", lcLinky)

                    lnStep = 2
                Case 2
                    lcImageLink = lcLinky
                    lnStep = 3
                Case 3
                    lcImageName = lcLinky

                    If CheckExtension(lcImageLink) Then
                        ' Appends the image's extension, with its dot, to the post address: an
                        ' image ending "abc.jpg" gives the post link "...?p=123.jpg".
                        lcPostLink += lcImageLink.Substring(lcImageLink.LastIndexOf("."), lcImageLink.Length - lcImageLink.LastIndexOf("."))

                        If CheckIgnore(lcPostLink, lcSource, lcImageLink) Then
                            Dim lcKey As Guid = Guid.NewGuid
                            Dim lnIndex As Integer

                            lnIndex = moPhotoList.Add(lcKey.ToString, lcSource, lcPostLink, lcImageLink)

                            If lnIndex >= 0 Then
                                moPhotoList.Item(lnIndex).Thumbnail = lcImageLink
                                moPhotoList.Item(lnIndex).Name = lcImageName
                            End If
                        End If
                    End If

                    lnStep = 1
            End Select

            lnCurImage += 1

            If loWatch.ElapsedMilliseconds > 300 Then
                loWatch.Stop()
                loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("load_mega"), lnCurImage, lnTotalImages)
                loBkw.ReportProgress(loStatus.Percent, loStatus)
                loWatch.Reset()
                loWatch.Start()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks a gallery one post page at a time. It reads the photo count and the first post
    ''' address, then fetches each post, takes the image stored under key '10', and reads the next
    ''' post address from the page's next-photo handler.
    ''' </summary>
    Private Sub GetLinksFromMegapix(tcSource As String)
        Dim loLink As Match
        Dim loStatus As New MIG_Satus
        Dim lnTotalImages As Integer = 0
        Dim lnCurImage As Integer = 0
        Dim loWatch As New Stopwatch
        Dim lcPostLink As String = Nothing
        Dim lcSource As String = tcSource
        Dim lcImageLink As String
        Dim loNewHeader As New WebHeaderCollection

        loWatch.Start()

        loLink = Regex.Match(lcSource, "(?<=var totalPhotos = )\d*(?=;)", RegexOptions.IgnoreCase)
        If loLink.Success Then
            With loNewHeader
                .Add("Content-Encoding", "gzip")
                .Add("P3P", "CP=""IDC DSP COR ADM DEVi TAIi PSA PSD IVAi IVDi CONi HIS OUR IND CNT""")
                .Add("Server", "Apache")
                .Add("Vary", "Accept-Encoding")
                .Add("Cache-Control", "no-store, no-cache, must-revalidate")
                .Add("Keep-Alive", "timeout=15, max=100")
            End With

            lnTotalImages = loLink.Value

            loLink = Regex.Match(lcSource, "(?<=""PURL"":"")[0-9a-zA-Z#:\/\=\.\-_?%&+;\\]*(?="")", RegexOptions.IgnoreCase)

            If loLink.Success Then
                lcPostLink = loLink.Value.Replace("\/", "/")

                For lnCurImage = 0 To lnTotalImages - 1
                    If lbCancel Then
                        Exit For
                    End If

                    If Not lcPostLink = Nothing Then
                        lcSource = GetSource2(lcPostLink, lnTimeout * 1000, loNewHeader)

                        If Not lcSource = Nothing Then
                            loLink = Regex.Match(lcSource, "(?<='10':')[0-9a-zA-Z#:\/\=\.\-_?%&+;\\]*(?=')", RegexOptions.IgnoreCase)

                            If loLink.Success Then
                                lcImageLink = loLink.Value

                                If CheckExtension(lcImageLink) Then
                                    If CheckIgnore(lcImageLink, lcSource, lcImageLink) Then
                                        Dim lcKey As Guid = Guid.NewGuid
                                        Dim lnIndex As Integer

                                        lnIndex = moPhotoList.Add(lcKey.ToString, lcSource, lcImageLink, lcImageLink)

                                        If lnIndex >= 0 Then moPhotoList.Item(lnIndex).Thumbnail = lcImageLink
                                    End If
                                End If

                                If loWatch.ElapsedMilliseconds > 300 Then
                                    loWatch.Stop()
                                    loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("load_mega"), lnCurImage, lnTotalImages)
                                    loBkw.ReportProgress(loStatus.Percent, loStatus)
                                    loWatch.Reset()
                                    loWatch.Start()
                                End If

                                ' When no next address is found, Value is empty and the remaining
                                ' iterations skip fetching.
                                lcPostLink = Regex.Match(lcSource, "(?<=goToNextPhoto = function\(\) \{itemClick\(\{PURL:')[0-9a-zA-Z#:\/\=\.\-_?%&+;\\]*(?=')", RegexOptions.IgnoreCase).Value
                            End If
                        End If
                    End If
                Next

            End If
        End If
    End Sub

    Private Function UseIE() As Boolean
        Dim llResult As Boolean = False

        If LoadThroughIE Or loProp.AlwaysLoadThroughIE Then
            llResult = True
        ElseIf Not loProp.UseIEWith = Nothing Then
            Dim loList As List(Of String) = (From S As String In (loProp.UseIEWith.Split(";"))).ToList

            For Each lcString In loList
                If Not lcString.Trim = Nothing Then
                    If mcMainPage.ToLower.Contains(lcString.Trim.ToLower) Then
                        llResult = True

                        Exit For
                    End If
                End If
            Next
        End If

        Return llResult
    End Function

    ''' <summary>
    ''' Same test against a given link. Unlike the overload above, entries are not trimmed before
    ''' the containment test, so " xyz" only matches a link containing the leading space.
    ''' </summary>
    Private Function UseIE(tcLink As String) As Boolean
        Dim llResult As Boolean = False

        If LoadThroughIE Or loProp.AlwaysLoadThroughIE Then
            llResult = True
        ElseIf Not loProp.UseIEWith = Nothing Then
            Dim loList As List(Of String) = (From S As String In (loProp.UseIEWith.Split(";"))).ToList

            For Each lcString In loList
                If Not lcString.Trim = Nothing Then
                    If tcLink.ToLower.Contains(lcString.ToLower) Then
                        llResult = True

                        Exit For
                    End If
                End If
            Next
        End If

        Return llResult
    End Function

    ''' <summary>
    ''' Loads the main page on the worker thread and fills the photo list. It returns True on
    ''' success; on failure it sets WithError, and any exception message lands in mcError. Hosts
    ''' with gallery helpers return straight after adding their links. All other pages go through
    ''' frames, a host or generic scan, then next-page and exploratory loading.
    ''' </summary>
    Private Function LoadLinks() As Boolean
        Try
            Dim lcSource As String
            Dim loWeb As Webpage
            Dim loFramesLinks As List(Of Hosts.FrameLink)
            Dim lbResult As Boolean = True

            Try
                Dim loStatus As Hosts.Base.MIG_Satus

                loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("load_page"), 0, 0)
                loBkw.ReportProgress(loStatus.Percent, loStatus)

                ' The address is rewritten for this host before any fetch, so everything later
                ' sees the rewritten address.
                If Hosts.SkinsBE.CheckLink(mcMainPage) Then
                    mcMainPage = Hosts.SkinsBE.ParseLink(mcMainPage)
                End If

                ' Pages that need a real browser go through a Webpage object; one host has a
                ' whole-page helper; everything else uses a plain web client.
                If UseIE() Or mcMainPage.ToLower.Contains("www.facebook.com") Or mcMainPage.ToLower.StartsWith("http://forum.skins.be") Then
                    loWeb = New Webpage(mcMainPage, loProp.Timeout * 1000)
                    lcSource = loWeb.GetSource(mcMainPage, loProp.Timeout * 1000)
                    loWeb.Dispose()
                ElseIf mcMainPage.ToLower.StartsWith("http://www.wikifeet.com") Then
                    lcSource = Hosts.Wikifeet.GetWholePage(mcMainPage, loProp.Timeout * 1000)
                Else
                    lcSource = GetSource2(mcMainPage, loProp.Timeout * 1000)
                End If

                ' An empty or missing source fails without setting mcError, so the completion
                ' status shows whatever error text was already there.
                If Not lcSource = Nothing Then
                    GetIconLink(lcSource)

                    Dim lcNewTitle As String
                    Dim lcNext As String

                    ' When there is no name yet, or the page was loaded through LoadThroughIE,
                    ' both name and tag come from the page title. DetectTitle may then swap the
                    ' name for a matching history entry. Otherwise the name is kept and only the
                    ' tag is refreshed.
                    If mcName = Nothing Or LoadThroughIE Then
                        mcName = SharedClass.NormalizeFullFileName(SharedClass.ReplaceSpecialChars(HttpUtility.UrlDecode(GetPageTitle(lcSource))))
                        mcTag = mcName

                        If loProp.DetectTitle Then DetectTitle()
                    Else
                        mcTag = SharedClass.ReplaceSpecialChars(HttpUtility.UrlDecode(GetPageTitle(lcSource)))
                    End If

                    lcNext = Nothing
                    loFramesLinks = Nothing

                    ' Gallery hosts set lbResult to False to mark that their helper ran. The check
                    ' below sets it back to True, falling back to the generic path, if the helper
                    ' found nothing usable.
                    If mcMainPage.ToLower.StartsWith("http://www.zimbio.com") Then
                        loFramesLinks = CheckZimbio(lcSource)

                        lbResult = False
                    ElseIf mcMainPage.ToLower.StartsWith("http://www.flickr.com") Then
                        loFramesLinks = CheckFlickr(lcSource)

                        lbResult = False
                    ElseIf mcMainPage.ToLower.StartsWith("http://egotastic.com") Then
                        loFramesLinks = CheckEgotastic()

                        lbResult = False
                    ElseIf mcMainPage.ToLower.StartsWith("http://wallpaperswide.com") Then
                        loFramesLinks = LoadWallpapersWide(lcSource)

                        lbResult = False
                    End If

                    If Not lbResult Then
                        If loFramesLinks Is Nothing Then
                            lbResult = True
                        ElseIf loFramesLinks.Count = 0 Then
                            lbResult = True
                        Else
                            ' A list is usable if any item has both an image link and a thumbnail
                            ' link. With two items, one lacking ImageLink, the count is 1,
                            ' lbResult stays False, and the list is added directly.
                            lbResult = (From O As Hosts.FrameLink In loFramesLinks Where Not O.ImageLink = Nothing And Not O.ThumbLink = Nothing).ToList.Count = 0
                        End If
                    End If

                    If Not lbResult Then
                        ' Gallery results skip the frame scan, the generic scan and pagination.
                        ' The result is whether the list had any items.
                        Return AddFromList(loFramesLinks, lcSource)
                    Else
                        ' Frame links are added first and bypass CheckIgnore. The scan below adds
                        ' to the same list, and only FilterRepeated compares its links against the
                        ' frame links already present.
                        loFramesLinks = CheckFrames(lcSource)
                        AddFromList(loFramesLinks, lcSource)

                        If mcMainPage.ToLower.StartsWith("https://plus.google.com") Then
                            GetLinksFromGooglePlus(lcSource)
                        ElseIf mcMainPage.ToLower.StartsWith("http://www.megapix.com") Then
                            GetLinksFromMegapix_TEMP(lcSource)
                        Else
                            ' The source is narrowed to a single post before scanning, so links
                            ' elsewhere in the page are not picked up.
                            If mcMainPage.ToLower.StartsWith("http://forum.usemycomputer.com") Then
                                lcSource = Hosts.UMC.GetSinglePost(mcMainPage, lcSource)
                            Else
                                lcSource = Hosts.Others.GetSinglePost(mcMainPage, lcSource)
                            End If

                            GetLinks(lcSource)
                        End If

                        Dim loExploratoryLinks As New List(Of Hosts.LinkAndDescription)

                        ' Next-page detection is per host. The generic branch below matches a
                        ' rel="next" anchor or a page= link titled Next.
                        If mcMainPage.ToLower.StartsWith("http://usemycomputer.com") Then
                            lcNext = Hosts.UMC.GetNextPage(lcSource, mcMainPage)
                        ElseIf mcMainPage.ToLower.StartsWith("http://forum.usemycomputer.com") Then
                            lcNext = Hosts.UMC.GetNextPageFromForum(lcSource, 1)
                        ElseIf mcMainPage.ToLower.StartsWith("http://www.imdb.") Then
                            lcNext = Hosts.IMDB.GetNextPage(lcSource, mcMainPage)
                        ElseIf mcMainPage.ToLower.StartsWith("http://hqimg.com") Then
                            lcNext = Hosts.HQIMG.GetNextPage(lcSource, mcMainPage)
                        ElseIf mcMainPage.ToLower.StartsWith("http://www.freewallpapersbase.com") Then
                            lcNext = Hosts.FreeWallpapersBase.GetNextPage(lcSource, mcMainPage)
                        ElseIf mcMainPage.ToLower.StartsWith("http://forums.thefashionspot.com") Then
                            lcNext = Hosts.TheFashionSpot.GetNextPage(lcSource, mcMainPage)
                        ElseIf mcMainPage.Trim.ToLower.StartsWith("http://photos.lucywho.com") Then
                            lcNext = Hosts.LuckyWho.GetNextPage(lcSource)
                        ElseIf mcMainPage.Trim.ToLower.StartsWith("http://www.lazygirls.info") Then
                            lcNext = Hosts.Lazygirls.GetNextPage(lcSource, mcMainPage)
                        Else
                            lcNewTitle = Nothing

                            Try
                                ' Item(0) throws when nothing matches; the catch below swallows
                                ' that, leaving lcNewTitle as Nothing.
                                lcNewTitle = SharedClass.ReplaceSpecialChars(Regex.Matches(lcSource, "(?<=<a rel=""next"" href="")[0-9a-zA-Z#:\/\=\.\-_?%&+;]*(page=\d*)|(?<=<a rel=""next"" href="")[0-9a-zA-Z#:\/\=\.\-_?%&+;]*(?="")|(?<=href="")[^""]*(page=\d*)(?="" title=""Next)", RegexOptions.IgnoreCase).Item(0).Value)
                            Catch lEx As Exception
                                ' Only ignore when the next page was not found
                            End Try

                            If Not lcNewTitle = Nothing Then
                                If lcNewTitle.ToLower.StartsWith("http://") Or lcNewTitle.ToLower.StartsWith("https://") Then
                                    lcNext = lcNewTitle
                                Else
                                    ' Skips a relative next link that the current address already
                                    ' ends with, so "…/thread?page=2" does not reload itself from
                                    ' "thread?page=2".
                                    If Not mcMainPage.ToLower.EndsWith(lcNewTitle.ToLower) Then
                                        lcNext = GetDomain(mcMainPage, True) + lcNewTitle
                                    End If
                                End If
                            End If

                            ' Exploratory search runs only for pages handled by the generic
                            ' branch.
                            If mlDoExploratory Then
                                loExploratoryLinks = Hosts.Foruns.DoExloratorySearch(mcMainPage, loBkw)
                            End If
                        End If

                        ' The main page counts as page 1. A ForumPagesPerLoad of 0 means no limit,
                        ' and 2 or more allows page 2, whose overload continues the chain.
                        If Not lcNext = Nothing And (loProp.ForumPagesPerLoad = 0 Or loProp.ForumPagesPerLoad >= 2) Then LoadLinks(lcNext, 2)

                        If loExploratoryLinks.Count > 0 And mlDoExploratory Then
                            ' Each exploratory link is loaded with its own next-page chain, which
                            ' starts numbering at 2.
                            For Each loItem As Hosts.LinkAndDescription In loExploratoryLinks
                                LoadLinks(loItem)
                            Next
                        End If

                        Return True
                    End If
                Else
                    mnStatus = MIG_Status.WithError

                    Return False
                End If
            Catch lEx As Exception
                mnStatus = MIG_Status.WithError
                mcError = lEx.Message

                Return False
            End Try
        Finally
            ' Runs even after the early Returns above, so the one-shot flag is always cleared.
            LoadThroughIE = False
        End Try

    End Function

    ''' <summary>
    ''' Collects the first page's links and then the rest of the gallery recursively, numbering the
    ''' second page as 2.
    ''' </summary>
    Private Function LoadWallpapersWide(source As String) As List(Of Hosts.FrameLink)
        Dim loResult As New List(Of Hosts.FrameLink)

        loResult.AddRange(Hosts.Wallpaperswide.Loadlinks(source, mcMainPage))

        Dim lcNextPage As String = Hosts.Wallpaperswide.GetNextPage(source, mcMainPage)
        If Not lcNextPage = "" Then loResult.AddRange(LoadWallpapersWide(lcNextPage, 2))

        Return loResult
    End Function

    ''' <summary>
    ''' Fetches one gallery page, adds its links, and recurses with page + 1 until no next page is
    ''' returned, so each page adds one level of recursion. Download errors propagate up to the
    ''' catch in LoadLinks.
    ''' </summary>
    Private Function LoadWallpapersWide(link As String, page As Integer) As List(Of Hosts.FrameLink)
        Dim loResult As New List(Of Hosts.FrameLink)
        Dim lcSource As String = ""
        Dim loStatus As Hosts.Base.MIG_Satus = Nothing

        loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("load_page") + " " + SharedClass.GetStringValue("page_num").Replace("<NUM>", page), 0, 0)
        loBkw.ReportProgress(loStatus.Percent, loStatus)

        Using loWeb As New ExtendedWebClient(loProp.Timeout * 1000)
            lcSource = loWeb.DownloadString(link)
        End Using

        If Not lcSource = "" Then
            loResult.AddRange(Hosts.Wallpaperswide.Loadlinks(lcSource, link))

            Dim lcNextPage As String = Hosts.Wallpaperswide.GetNextPage(lcSource, mcMainPage)
            If Not lcNextPage = "" Then loResult.AddRange(LoadWallpapersWide(lcNextPage, page + 1))
        End If

        Return loResult
    End Function

    ''' <summary>
    ''' Loads follow-up page nIndex of a paginated page. Its frame links are added without
    ''' filtering, and it then runs the generic scan and looks for the next page. With
    ''' ForumPagesPerLoad 3, page 2 loads page 3 because 2 is less than 3, but page 3 stops because
    ''' 3 is not, so three pages load in total.
    ''' </summary>
    Private Function LoadLinks(tcLink As String, nIndex As Integer) As Boolean
        Try
            Dim loStatus As New Hosts.Base.MIG_Satus
            Dim lcSource As String
            Dim lcNewTitle As String
            Dim loWeb As Webpage
            Dim lcNext As String
            Dim loFramesLinks As List(Of Hosts.FrameLink)

            loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("load_page") + " " + SharedClass.GetStringValue("page_num").Replace("<NUM>", nIndex), 0, 0)
            loBkw.ReportProgress(loStatus.Percent, loStatus)

            lcSource = Nothing
            ' This host test compares the address without lowercasing, unlike the tests in the
            ' main-page overload.
            If mcMainPage.StartsWith("http://www.facebook.com/") Or UseIE(tcLink) Then
                loWeb = New Webpage(tcLink, loProp.Timeout * 1000)
                lcSource = loWeb.GetSource(tcLink, loProp.Timeout * 1000)
                loWeb.Dispose()
            Else
                lcSource = GetSource2(tcLink, loProp.Timeout * 1000)
            End If

            If Not lcSource = Nothing Then
                lcNext = Nothing

                loFramesLinks = CheckFrames(lcSource)

                If loFramesLinks.Count > 0 Then
                    For Each loItem As Hosts.FrameLink In loFramesLinks
                        Dim lcKey As Guid = Guid.NewGuid
                        Dim lnIndex As Integer

                        lnIndex = moPhotoList.Add(lcKey.ToString, lcSource, loItem.ImageLink, loItem.ThumbLink)
                        If lnIndex >= 0 Then moPhotoList.Item(lnIndex).Thumbnail = loItem.ThumbLink
                    Next
                End If

                GetLinks(lcSource)

                If mcMainPage.ToLower.StartsWith("http://usemycomputer.com") Then
                    lcNext = Hosts.UMC.GetNextPage(lcSource, tcLink)
                ElseIf mcMainPage.ToLower.StartsWith("http://forum.usemycomputer.com") Then
                    ' The forum helper receives the page index, whereas the other helpers receive
                    ' the current or main address.
                    lcNext = Hosts.UMC.GetNextPageFromForum(lcSource, nIndex)
                ElseIf mcMainPage.ToLower.StartsWith("http://www.imdb.") Then
                    lcNext = Hosts.IMDB.GetNextPage(lcSource, mcMainPage)
                ElseIf mcMainPage.ToLower.StartsWith("http://hqimg.com/") Then
                    lcNext = Hosts.HQIMG.GetNextPage(lcSource, mcMainPage)
                ElseIf mcMainPage.ToLower.StartsWith("http://www.freewallpapersbase.com") Then
                    lcNext = Hosts.FreeWallpapersBase.GetNextPage(lcSource, tcLink)
                ElseIf mcMainPage.ToLower.StartsWith("http://forums.thefashionspot.com") Then
                    lcNext = Hosts.TheFashionSpot.GetNextPage(lcSource, tcLink)
                ElseIf mcMainPage.Trim.ToLower.StartsWith("http://photos.lucywho.com") Then
                    lcNext = Hosts.LuckyWho.GetNextPage(lcSource)
                ElseIf mcMainPage.Trim.ToLower.StartsWith("http://www.lazygirls.info") Then
                    lcNext = Hosts.Lazygirls.GetNextPage(lcSource, tcLink)
                Else
                    lcNewTitle = Nothing

                    Try
                        lcNewTitle = SharedClass.ReplaceSpecialChars(Regex.Matches(lcSource, "(?<=<a rel=""next"" href="")[0-9a-zA-Z#:\/\=\.\-_?%&+;]*(page=\d*)|(?<=<a rel=""next"" href="")[0-9a-zA-Z#:\/\=\.\-_?%&+;]*(?="")|(?<=href="")[^""]*(page=\d*)(?="" title=""Next)", RegexOptions.IgnoreCase).Item(0).Value)
                    Catch lEx As Exception
                        ' Only ignore when the next page was not found
                    End Try

                    If Not lcNewTitle = Nothing Then
                        If lcNewTitle.ToLower.StartsWith("http://") Or lcNewTitle.ToLower.StartsWith("https://") Then
                            lcNext = lcNewTitle
                        Else
                            If Not mcMainPage.ToLower.EndsWith(lcNewTitle.ToLower) Then
                                lcNext = GetDomain(mcMainPage, True) + lcNewTitle
                            End If
                        End If
                    End If
                End If

                ' The recursive call's result is not used. A failure there sets WithError, but if
                ' the main load returned True, RunWorkerCompleted then sets the status back to
                ' Ready.
                If Not lcNext = Nothing And (loProp.ForumPagesPerLoad = 0 Or nIndex < loProp.ForumPagesPerLoad) Then LoadLinks(lcNext, nIndex + 1)

                Return True
            Else
                mnStatus = MIG_Status.WithError

                Return False
            End If
        Catch lEx As Exception
            mnStatus = MIG_Status.WithError
            mcError = lEx.Message

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads one link found by exploratory search, showing its description in the status. Otherwise
    ''' it behaves like the page overload. Its own next-page chain starts at 2, and the forum helper
    ''' is always given page 1.
    ''' </summary>
    Private Function LoadLinks(toLinkAndDescription As Hosts.LinkAndDescription) As Boolean
        Try
            Dim loStatus As New Hosts.Base.MIG_Satus
            Dim lcSource As String
            Dim lcNewTitle As String
            Dim loWeb As Webpage
            Dim lcNext As String
            Dim loFramesLinks As List(Of Hosts.FrameLink)

            loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("load_page") + " """ + toLinkAndDescription.Description + """", 0, 0)
            loBkw.ReportProgress(loStatus.Percent, loStatus)

            lcSource = Nothing
            If mcMainPage.StartsWith("http://www.facebook.com/") Or UseIE(toLinkAndDescription.Link) Then
                loWeb = New Webpage(toLinkAndDescription.Link, loProp.Timeout * 1000)
                lcSource = loWeb.GetSource(toLinkAndDescription.Link, loProp.Timeout * 1000)
                loWeb.Dispose()
            Else
                lcSource = GetSource2(toLinkAndDescription.Link, loProp.Timeout * 1000)
            End If

            If Not lcSource = Nothing Then
                lcNext = Nothing

                loFramesLinks = CheckFrames(lcSource)

                If loFramesLinks.Count > 0 Then
                    For Each loItem As Hosts.FrameLink In loFramesLinks
                        Dim lcKey As Guid = Guid.NewGuid
                        Dim lnIndex As Integer

                        lnIndex = moPhotoList.Add(lcKey.ToString, lcSource, loItem.ImageLink, loItem.ThumbLink)
                        If lnIndex >= 0 Then moPhotoList.Item(lnIndex).Thumbnail = loItem.ThumbLink
                    Next
                End If

                GetLinks(lcSource)

                If mcMainPage.ToLower.StartsWith("http://usemycomputer.com") Then
                    lcNext = Hosts.UMC.GetNextPage(lcSource, toLinkAndDescription.Link)
                ElseIf mcMainPage.ToLower.StartsWith("http://forum.usemycomputer.com") Then
                    lcNext = Hosts.UMC.GetNextPageFromForum(lcSource, 1)
                ElseIf mcMainPage.ToLower.StartsWith("http://www.imdb.") Then
                    lcNext = Hosts.IMDB.GetNextPage(lcSource, mcMainPage)
                ElseIf mcMainPage.ToLower.StartsWith("http://hqimg.com/") Then
                    lcNext = Hosts.HQIMG.GetNextPage(lcSource, mcMainPage)
                ElseIf mcMainPage.ToLower.StartsWith("http://www.freewallpapersbase.com") Then
                    lcNext = Hosts.FreeWallpapersBase.GetNextPage(lcSource, toLinkAndDescription.Link)
                ElseIf mcMainPage.ToLower.StartsWith("http://forums.thefashionspot.com") Then
                    lcNext = Hosts.TheFashionSpot.GetNextPage(lcSource, toLinkAndDescription.Link)
                ElseIf mcMainPage.Trim.ToLower.StartsWith("http://photos.lucywho.com") Then
                    lcNext = Hosts.LuckyWho.GetNextPage(lcSource)
                ElseIf mcMainPage.Trim.ToLower.StartsWith("http://www.lazygirls.info") Then
                    lcNext = Hosts.Lazygirls.GetNextPage(lcSource, toLinkAndDescription.Link)
                Else
                    lcNewTitle = Nothing

                    Try
                        lcNewTitle = SharedClass.ReplaceSpecialChars(Regex.Matches(lcSource, "(?<=<a rel=""next"" href="")[0-9a-zA-Z#:\/\=\.\-_?%&+;]*(page=\d*)|(?<=<a rel=""next"" href="")[0-9a-zA-Z#:\/\=\.\-_?%&+;]*(?="")|(?<=href="")[^""]*(page=\d*)(?="" title=""Next)", RegexOptions.IgnoreCase).Item(0).Value)
                    Catch lEx As Exception
                        ' Only ignore when the next page was not found
                    End Try

                    If Not lcNewTitle = Nothing Then
                        If lcNewTitle.ToLower.StartsWith("http://") Or lcNewTitle.ToLower.StartsWith("https://") Then
                            lcNext = lcNewTitle
                        Else
                            If Not mcMainPage.ToLower.EndsWith(lcNewTitle.ToLower) Then
                                lcNext = GetDomain(mcMainPage, True) + lcNewTitle
                            End If
                        End If
                    End If
                End If

                If Not lcNext = Nothing And (loProp.ForumPagesPerLoad = 0 Or loProp.ForumPagesPerLoad >= 2) Then LoadLinks(lcNext, 2)

                Return True
            Else
                mnStatus = MIG_Status.WithError

                Return False
            End If
        Catch lEx As Exception
            mnStatus = MIG_Status.WithError
            mcError = lEx.Message

            Return False
        End Try
    End Function

    Private Function TryNormalizeLink(tcMainLink As String, tcFinalLink As String) As String
        If Not tcMainLink = Nothing And Not tcFinalLink = Nothing Then
            Dim lcBaseLink As String

            If tcFinalLink.ToLower.StartsWith("http://") Or tcFinalLink.ToLower.StartsWith("https://") Then
                Return tcFinalLink
            Else
                lcBaseLink = tcMainLink
                If lcBaseLink.EndsWith("/") Then
                    lcBaseLink += tcFinalLink
                Else
                    lcBaseLink = Left(lcBaseLink, lcBaseLink.LastIndexOf("/") + 1) + tcFinalLink
                End If

                Return lcBaseLink
            End If
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Adds each frame link without passing it through CheckIgnore, setting the thumbnail and,
    ''' where present, the name. It returns whether the list had any items.
    ''' </summary>
    Private Function AddFromList(toList As List(Of Hosts.FrameLink), tcSource As String) As Boolean
        If toList.Count > 0 Then
            For Each loItem In toList
                Dim lcKey As Guid = Guid.NewGuid
                Dim lnIndex As Integer

                lnIndex = moPhotoList.Add(lcKey.ToString, tcSource, loItem.ImageLink, loItem.ThumbLink)
                If lnIndex >= 0 Then
                    moPhotoList.Item(lnIndex).Thumbnail = loItem.ThumbLink

                    If Not loItem.Name = Nothing Then moPhotoList.Item(lnIndex).Name = loItem.Name
                End If
            Next
        End If

        Return toList.Count > 0
    End Function

    ''' <summary>
    ''' Loads the first album page, then more pages while the album is not at its end and the count
    ''' is under FlickrPagesPerLoad, where 0 means no limit. The status text carries the page
    ''' numbers, so the overload without a percent suffix is used.
    ''' </summary>
    Private Function CheckFlickr(tcSource As String) As List(Of Hosts.FrameLink)
        Dim lnTotal As Integer
        Dim loFlickr As Hosts.Flickr
        Dim loResult As List(Of Hosts.FrameLink)
        Dim loStatus As New Hosts.Base.MIG_Satus
        Dim lnIndex As Integer = 1

        loFlickr = New Hosts.Flickr(tcSource, loProp.Timeout * 1000)
        loResult = New List(Of Hosts.FrameLink)

        With loFlickr
            lnTotal = .TotalPages

            loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("load_flickr").Replace("<CUR>", .CurrentPage).Replace("<TOTAL>", lnTotal), .CurrentPage - 1, lnTotal, False)
            loBkw.ReportProgress(loStatus.Percent, loStatus)

            .LoadImages()

            While Not .EndOfAlbum And (loProp.FlickrPagesPerLoad = 0 Or lnIndex < loProp.FlickrPagesPerLoad)
                If lbCancel Then
                    Exit While
                Else
                    lnTotal = .TotalPages
                    ' Caps the displayed total at the limit: with a limit of 5 and 12 pages, the
                    ' text shows 5. With a limit of 0, the total becomes 0, and SetStatus then
                    ' reports 0 percent.
                    If lnTotal > loProp.FlickrPagesPerLoad Then lnTotal = loProp.FlickrPagesPerLoad

                    loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("load_flickr").Replace("<CUR>", .CurrentPage).Replace("<TOTAL>", lnTotal), .CurrentPage - 1, lnTotal, False)
                    loBkw.ReportProgress(loStatus.Percent, loStatus)

                    .LoadImages()

                    lnIndex += 1
                End If
            End While

            loResult = .Images
        End With

        Return loResult
    End Function

    ''' <summary>
    ''' Starts the helper's asynchronous browse and keeps polling its Status until it leaves
    ''' Browsing. The helper's own status text is forwarded about every 300 ms, and cancellation is
    ''' passed on. Afterwards the gallery title becomes the job name and tag.
    ''' </summary>
    Private Function CheckEgotastic() As List(Of Hosts.FrameLink)
        Dim loEgotastic As New Hosts.Egotastic(mcMainPage, lnTimeout * 1000)
        Dim loStatus As New Hosts.Base.MIG_Satus
        Dim loWatch As New Stopwatch

        loEgotastic.BrowseAsync()
        loWatch.Start()

        While loEgotastic.Status = Hosts.Egotastic.EGOTASTIC_STATUS.Browsing
            If lbCancel Then loEgotastic.Cancel()

            If loWatch.ElapsedMilliseconds > 300 Then
                loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, loEgotastic.StatusDescription, 0, 0)
                loBkw.ReportProgress(0, loStatus)

                loWatch.Reset()
                loWatch.Start()
            End If
        End While

        mcName = loEgotastic.GalleryTitle
        mcTag = mcName
        If loProp.DetectTitle Then DetectTitle()

        Return loEgotastic.Links
    End Function

    ''' <summary>
    ''' Handles two modes. A browsable gallery is browsed by the helper while its progress is
    ''' polled. Otherwise pictures are stepped through one at a time with LoadNext, and each current
    ''' address is used as both link and thumbnail. The function name itself serves as the result
    ''' variable. Cancellation empties the result, which makes LoadLinks fall back to the generic
    ''' path.
    ''' </summary>
    Private Function CheckZimbio(tcSource As String) As List(Of Hosts.FrameLink)
        Dim loZimbio As Hosts.Zimbio
        Dim loStatus As New Hosts.Base.MIG_Satus
        Dim lnIndex As Integer = 1
        Dim lnTotalImages As Integer
        Dim lnCurrentImage As Integer
        Dim loWatch As New Stopwatch

        loZimbio = New Hosts.Zimbio(tcSource, loProp.Timeout * 1000, mcMainPage)
        CheckZimbio = New List(Of Hosts.FrameLink)

        With loZimbio
            If .Browsable Then
                .Browse(mcMainPage)
                loWatch.Start()

                While .Status = Hosts.Zimbio.ZIMBIO_STATUS.Browsing
                    If lbCancel Then
                        .CancelBrowsing()
                    End If

                    If loWatch.ElapsedMilliseconds > 300 Then
                        loWatch.Stop()

                        If .CurrentPage > 0 Then
                            loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("load_zimbio"), .CurrentPage, .LastPage)
                        Else
                            loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("load_zimbio"), 0, 0)
                        End If

                        loBkw.ReportProgress(loStatus.Percent, loStatus)

                        loWatch.Reset()
                        loWatch.Start()
                    End If
                End While

                CheckZimbio = .ListOfLinks
            Else
                CheckZimbio.Add(New Hosts.FrameLink(.CurrentLink, .CurrentLink))
                loWatch.Start()

                lnCurrentImage = .CurrentPicture
                lnTotalImages = .TotalPictures

                ' Stops at the last picture or at ZimbioImagesPerLoad, where 0 means no limit.
                ' Starting at picture 1 of 10 with a limit of 3, the first add plus two loop
                ' passes give 3 links.
                While lnCurrentImage < lnTotalImages And (loProp.ZimbioImagesPerLoad = 0 Or lnIndex < loProp.ZimbioImagesPerLoad)
                    If lbCancel Then
                        Exit While
                    End If

                    If loWatch.ElapsedMilliseconds > 300 Then
                        loWatch.Stop()
                        loStatus = SetStatus(MIG_Satus.MIG_StatusType.WorkingMinor, SharedClass.GetStringValue("load_zimbio"), .CurrentPicture, .TotalPictures)
                        loBkw.ReportProgress(loStatus.Percent, loStatus)
                        loWatch.Reset()
                        loWatch.Start()
                    End If

                    .LoadNext()

                    CheckZimbio.Add(New Hosts.FrameLink(.CurrentLink, .CurrentLink))

                    lnCurrentImage += 1
                    lnIndex += 1
                End While
            End If
        End With

        If lbCancel Then CheckZimbio.Clear()
    End Function

    ''' <summary>
    ''' Cuts the source into blocks that start at each iframe with a class attribute and passes each
    ''' block to the Frames helper. Links from every block it accepts are collected. One helper
    ''' instance serves all blocks and is disposed by Using.
    ''' </summary>
    Private Function CheckFrames(tcSource As String) As List(Of Hosts.FrameLink)
        Dim lnBK As Integer
        Dim loResult As New List(Of Hosts.FrameLink)
        Dim loStatus As New Hosts.Base.MIG_Satus

        lnBK = tcSource.IndexOf("<iframe class=")
        Using loFrame As New Hosts.Frames(loProp.Timeout * 1000)
            While lnBK >= 0
                ' lnFinal lands just past the closing tag ("</iframe>" is nine characters), or at
                ' the end of a source with none. The next search starts from there, so each frame
                ' is checked only once.
                Dim lnFinal As Integer = tcSource.IndexOf("</iframe>", lnBK)
                lnFinal = If(lnFinal < 0, tcSource.Length, lnFinal + 9)

                If loFrame.Check(tcSource.Substring(lnBK, lnFinal - lnBK)) Then loResult.AddRange(loFrame.Links)

                lnBK = tcSource.IndexOf("<iframe class=", lnFinal)
            End While

        End Using

        Return loResult
    End Function

    ''' <summary>
    ''' The element is late-bound, so classname is resolved at run time. Any failure, such as a
    ''' missing member or Nothing, counts as not ignored.
    ''' </summary>
    Private Function CheckClass(toElement As Object) As Boolean
        Try
            Return Not ccHTMLElementClassIgnore.Contains(toElement.classname)
        Catch lEx As Exception
            Return True
        End Try
    End Function

    Private Function GetDomain(tcLink As String, tlWithEndSlash As Boolean, Optional tcDefault As String = "") As String
        Dim lcResult As String = Nothing

        If tcDefault = "" Then
            Dim lcScheme As String = If(tcLink.ToLower.StartsWith("https://"), "https://", "http://")
            Dim lcStart As String = Replace(tcLink, lcScheme, Nothing, Compare:=CompareMethod.Text)
            Dim lcTemp() As String = lcStart.Split("/")

            lcResult = lcScheme + lcTemp(0)

            If tlWithEndSlash Then lcResult += "/"
        Else
            lcResult = tcDefault
        End If

        Return lcResult
    End Function

    Private Function GetDomainCurrent(tcLink As String) As String
        Dim lcResult As String = tcLink.Substring(0, tcLink.LastIndexOf("/") + 1)

        Return lcResult
    End Function

    ''' <summary>
    ''' Returns False and records an IgnoreItem when the link contains any ignore expression;
    ''' otherwise it may run the repeat check. Matching uses String.Contains, so it is
    ''' case-sensitive despite Option Compare Text, and only tcLink is tested, never the thumbnail.
    ''' With expressions "ads; banner" and a link ".../banner/1.jpg", the link is rejected and the
    ''' untrimmed " banner" is stored as the reason.
    ''' </summary>
    Public Function CheckIgnore(tcLink As String, tcSource As String, tcMin As String) As Boolean
        Dim llOK As Boolean = True
        Dim loIgnoreList As List(Of String)
        Dim lcItem As IgnoreItem

        ' The auto-ignore list and the repeat check also run with no IgnoreExpressions.
        If Not loProp.IgnoreExpressions = Nothing Or loProp.FilterUnrelated Or loProp.FilterRepeated Then
            If Not loProp.IgnoreExpressions = String.Empty Or loProp.FilterUnrelated Or loProp.FilterRepeated Then
                ' Concatenating with "" turns a missing expression string into an empty one before
                ' Split. Blank entries, such as the one after a trailing ";", are skipped below.
                loIgnoreList = ("" & loProp.IgnoreExpressions).Split(";").ToList

                If loProp.FilterUnrelated Then loIgnoreList.AddRange(ccAutoIgnore.Split("|").ToList)

                For Each lcString In loIgnoreList.ToList
                    If Not Trim(lcString) = Nothing Then
                        If tcLink.Contains(Trim(lcString)) Then
                            lcItem = New IgnoreItem(tcLink, lcString)
                            lcItem.Source = tcSource
                            lcItem.Miniature = tcMin
                            moIgnoreList.Add(lcItem)

                            Return False
                        End If
                    End If
                Next

                ' Only reached when no expression matched, since any match has already returned
                ' False.
                If llOK And loProp.FilterRepeated Then llOK = CheckOnList(tcLink, tcSource, tcMin)
            End If
        End If

        Return llOK
    End Function

    Private Function CheckOnList(tcLink As String, tcSource As String, tcMin As String) As Boolean
        Dim llOK As Boolean = True
        Dim loResults As List(Of Photo)

        loResults = (From P As Photo In moPhotoList Where P.Link = tcLink).ToList

        If loResults.Count > 0 Then
            Dim loItem As New IgnoreItem(tcLink, SharedClass.GetStringValue("repeated"))

            loItem.Source = tcSource
            loItem.Miniature = tcMin
            moIgnoreList.Add(loItem)

            Return False
        End If

        Return llOK
    End Function

    ''' <summary>
    ''' Builds a status object. A percent is computed only when both value and max are non-zero,
    ''' because an Integer equal to Nothing is 0. CInt rounds halves to even: 3 of 12 gives 25, 1 of
    ''' 8 (12.5) gives 12, and 3 of 8 (37.5) gives 38. The percent is also added to a non-empty
    ''' description as " (25%)...".
    ''' </summary>
    Private Function SetStatus(tnType As Hosts.Base.MIG_Satus.MIG_StatusType, tcDescription As String, tnValue As Integer, tnMax As Integer) As Hosts.Base.MIG_Satus
        Dim loStatus As New Hosts.Base.MIG_Satus

        loStatus.Type = tnType
        loStatus.Description = tcDescription

        If Not tnValue = Nothing And Not tnMax = Nothing Then
            loStatus.Percent = CInt(tnValue / tnMax * 100)

            If Not tcDescription = Nothing Then
                loStatus.Description += " (" & loStatus.Percent & "%)..."
            End If
        Else
            loStatus.Percent = 0
        End If

        loStatus.Current = tnValue
        loStatus.Total = tnMax

        Return loStatus
    End Function

    ''' <summary>
    ''' Same rules, but the percent suffix is added to the description only when tlWithPercent is
    ''' True. CheckFlickr passes False because its text already shows page numbers.
    ''' </summary>
    Private Function SetStatus(tnType As Hosts.Base.MIG_Satus.MIG_StatusType, tcDescription As String, tnValue As Integer, tnMax As Integer, tlWithPercent As Boolean) As Hosts.Base.MIG_Satus
        Dim loStatus As New Hosts.Base.MIG_Satus

        loStatus.Type = tnType
        loStatus.Description = tcDescription

        If Not tnValue = Nothing And Not tnMax = Nothing Then
            loStatus.Percent = CInt(tnValue / tnMax * 100)

            If Not tcDescription = Nothing And tlWithPercent Then
                loStatus.Description += " (" & loStatus.Percent & "%)..."
            End If
        Else
            loStatus.Percent = 0
        End If

        loStatus.Current = tnValue
        loStatus.Total = tnMax

        Return loStatus
    End Function
#End Region

#Region " Background Worker "
    ''' <summary>
    ''' Runs on a pool thread. LoadMainPage stores the result of LoadLinks. LoadThumbs loads each
    ''' missing thumbnail and reports after every photo; for photos that already have a thumbnail,
    ''' the previous status object is sent again. With 5 photos, the max is 4, so photo index 2
    ''' reports 50 and index 0 reports 0.
    ''' </summary>
    Private Sub loBkw_DoWork(sender As Object, e As DoWorkEventArgs) Handles loBkw.DoWork
        Dim llResult As Boolean = False

        Select Case Action
            Case MIG_Action.LoadMainPage
                mnStatus = MIG_Status.LoadingLinks
                e.Result = LoadLinks()
            Case MIG_Action.LoadThumbs
                Try
                    Dim lnTCount As Integer = moPhotoList.Count - 1
                    Dim loStatus As New Hosts.Base.MIG_Satus

                    For iLoad As Integer = 0 To moPhotoList.Count - 1
                        If moPhotoList(iLoad).Thumb Is Nothing Then
                            moPhotoList.Item(iLoad).LoadThumb()
                            loStatus = SetStatus(MIG_Satus.MIG_StatusType.ThumbLoaded, SharedClass.GetStringValue("load_thumbs"), iLoad, lnTCount)
                        End If

                        If lbCancel Then Exit For

                        loBkw.ReportProgress(loStatus.Percent, loStatus)
                    Next

                    llResult = True
                Catch lEx As Exception
                    llResult = False
                End Try

                e.Result = llResult
        End Select
    End Sub

    ''' <summary>
    ''' Runs on the synchronization context captured by RunWorkerAsync. The cast relies on every
    ''' ReportProgress call in this class passing a MIG_Satus. For ThumbLoaded, Current holds the
    ''' photo index. The percent and description are stored whatever the type, including types not
    ''' listed here.
    ''' </summary>
    Private Sub loBkw_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles loBkw.ProgressChanged
        Dim loStatus As Hosts.Base.MIG_Satus = CType(e.UserState, Hosts.Base.MIG_Satus)

        Select Case loStatus.Type
            Case Hosts.Base.MIG_Satus.MIG_StatusType.WorkingMinor
                RaiseEvent StatusUpdated(mcKey, loStatus.Description, loStatus.Percent)
            Case Hosts.Base.MIG_Satus.MIG_StatusType.TitleChanged
                RaiseEvent TitleChanged(mcKey, loStatus.Description)
            Case Hosts.Base.MIG_Satus.MIG_StatusType.TimeOut
                RaiseEvent TimeOut(mcKey)
            Case Hosts.Base.MIG_Satus.MIG_StatusType.ThumbLoaded
                RaiseEvent ThumbLoaded(loStatus.Current, mcKey)
        End Select

        mnPercent = loStatus.Percent
        mcStatusDescription = loStatus.Description
    End Sub

    ''' <summary>
    ''' If the run was not cancelled, a successful page load sets Ready with a count such as "Ready
    ''' - 5 imgs"; the "s" is added only when the count is above 1. A failed load shows mcError
    ''' instead, and either case can add the ignored-link count. MainPageLoaded reports success as
    ''' "status is not WithError". A cancelled run ends as WithError and raises Canceled.
    ''' </summary>
    Private Sub loBkw_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles loBkw.RunWorkerCompleted
        If Not lbCancel Then
            If Action = MIG_Action.LoadMainPage Then
                If e.Result = True Then
                    mnStatus = MIG_Status.Ready
                    mcStatusDescription = SharedClass.GetStringValue("ready") + " - " & moPhotoList.Count & " " & SharedClass.GetStringValue("img_l") & IIf(moPhotoList.Count > 1, "s", Nothing)

                    If moIgnoreList.Count > 0 Then mcStatusDescription += " " + SharedClass.GetStringValue("lnks_ignore_count").Replace("<COUNT>", moIgnoreList.Count)
                Else
                    mcStatusDescription = mcError

                    If moIgnoreList.Count > 0 Then mcStatusDescription += " " + SharedClass.GetStringValue("lnks_ignore_count").Replace("<COUNT>", moIgnoreList.Count)
                End If

                RaiseEvent MainPageLoaded(mcKey, mcName, Not mnStatus = MIG_Status.WithError)
            ElseIf Action = MIG_Action.LoadThumbs Then
                mnStatus = MIG_Status.Ready
                ' ThumbsLoaded follows the worker's result, so LoadThumbs will not run again once
                ' it has succeeded.
                mbThumbsLoaded = e.Result
            End If
        Else
            mnStatus = MIG_Status.WithError
            mcError = SharedClass.GetStringValue("canceled_usr")

            RaiseEvent Canceled(mcKey)
        End If

        ' Cleared last so the next run starts uncancelled.
        lbCancel = False
    End Sub
#End Region

#Region " Private Functions "
    ''' <summary>
    ''' At the earliest position in the source, the alternatives are tried in order: the meta title,
    ''' then the title tag with various whitespace. Because "." excludes line breaks, most titles
    ''' spanning lines only match through the whitespace alternatives. Characters that are invalid
    ''' in file names become spaces, so "A/B: C" becomes "A B  C" on Windows. An empty result
    ''' becomes the localized new-job text.
    ''' </summary>
    Private Function GetPageTitle(tcSource As String) As String
        Dim lcResult As String

        lcResult = Regex.Match(tcSource, "(?<=<meta name=""title"" content="").*(?=""/>)|(?<=<title>).*(?=</title>)|(?<=<title>\s).*\s(?=</title>)|(?<=<title>\s*).*\s*(?=</title>)", RegexOptions.IgnoreCase).Value.Trim

        If Not lcResult = Nothing Then
            For Each lcChars In Path.GetInvalidFileNameChars
                lcResult = Replace(lcResult, lcChars, " ")
            Next
        End If

        If Trim(lcResult) = Nothing Then lcResult = SharedClass.GetStringValue("new_job")

        Return Trim(lcResult)
    End Function

    ''' <summary>
    ''' Takes the text after the last dot, lowercased, and tests whether the allowed list contains
    ''' it. This is containment, not equality, so "jp" or "if" also pass, while "jpg?w=1" fails. For
    ''' one host, a thumbnail query suffix is removed first. Empty text, or text without a dot,
    ''' gives False.
    ''' </summary>
    Private Function CheckExtension(tcLink As String) As Boolean
        Dim llResult As Boolean = False
        Dim lcExtensions As String = "jpg|jpeg|bmp|png|tiff|tif|gif"
        Dim lcLink As String = tcLink
        Dim lcExtension As String
        Dim coTemp() As String

        If mcMainPage.ToLower.Contains("http://hqimg.com/") Then
            lcLink = lcLink.Replace("?action=thumb", "")
        End If

        If Not lcLink = Nothing And lcLink.Contains(".") Then
            coTemp = Split(lcLink, ".")
            lcExtension = coTemp(coTemp.GetUpperBound(0)).ToLower
            llResult = lcExtensions.Contains(lcExtension)
        End If

        Return llResult
    End Function
#End Region

#Region " Photo Events "

    ''' <summary>
    ''' Once a photo has resolved its final address, its download starts. On failure, the photo's
    ''' error text is passed through _ImageDownloaded in place of a path, so the refill and
    ''' completion logic still run. Exceptions are shown in a message box.
    ''' </summary>
    Private Sub moPhotoList_FinalLinkLoaded(tcKey As String, tbSuccess As Boolean) Handles moPhotoList.FinalLinkLoaded
        Try
            Dim lnIndex As Integer

            lnIndex = moPhotoList.IndexOf(moPhotoList.Item(tcKey))

            If Not lnIndex < 0 Then
                If tbSuccess Then
                    moPhotoList.Item(tcKey).DownloadImage()
                Else
                    _ImageDownloaded(tcKey, moPhotoList.Item(tcKey).Error, tbSuccess)
                End If
            End If
        Catch lEx As Exception
            SharedClass.ObmetoMsgBox(lEx, My.Application.Info.ProductName + " - Error 0002")
        End Try
    End Sub

    Private Sub moPhotoList_ImageDownloaded(tcKey As String, tcPath As String, tbSuccess As Boolean) Handles moPhotoList.ImageDownloaded
        _ImageDownloaded(tcKey, tcPath, tbSuccess)
    End Sub

    ''' <summary>
    ''' Only successes count: 7 of 10 gives 70 percent. During DownloadAll, new photos start until
    ''' the downloading count reaches lnMaxDownloads or NextDownload returns Nothing, which keeps
    ''' the pool full as each download ends. The refill and CheckJobStatus run even when the key is
    ''' not found in the list.
    ''' </summary>
    Private Sub _ImageDownloaded(tcKey As String, tcPath As String, tbSuccess As Boolean)
        Dim lnIndex As Integer = 0

        lnIndex = moPhotoList.IndexOf(moPhotoList.Item(tcKey))
        If lnIndex >= 0 Then
            lnCurPhoto += IIf(tbSuccess, 1, 0)

            If lnTotalPhotos > 0 Then
                mnPercent = CInt(lnCurPhoto / lnTotalPhotos * 100)
            Else
                mnPercent = 0
            End If

            mcStatusDescription = SharedClass.GetStringValue("down_percent").Replace("<PERCENT>", mnPercent)

            RaiseEvent ImageDownloaded(lnIndex, mcKey, tcPath, tbSuccess)
        End If

        If mnAction = MIG_Action.DownloadAll Then
            Dim loPhoto As Photo

            While moPhotoList.GetDownloadingPhotos.Count < lnMaxDownloads
                loPhoto = moPhotoList.NextDownload()

                If Not loPhoto Is Nothing Then loPhoto.LoadFinalLinkAsync(GetTiff) Else Exit While
            End While
        End If

        CheckJobStatus()
    End Sub

    ''' <summary>
    ''' The job counts as finished when a DownloadAll has nothing left downloading, after any
    ''' completion in single Download mode, or when the list is empty. "All downloaded" needs the
    ''' percent to round to 100, and 199 of 200 (99.5) rounds to 100. A single download in a list of
    ''' 4 gives 25 and so reports "some downloaded".
    ''' </summary>
    Private Sub CheckJobStatus()
        If (moPhotoList.GetDownloadingPhotos.Count = 0 And mnAction = MIG_Action.DownloadAll) Or mnAction = MIG_Action.Download Or moPhotoList.Count = 0 Then
            mnStatus = MIG_Status.Ready

            If mnPercent = 100 Then
                mcStatusDescription = SharedClass.GetStringValue("all_down")
            Else
                mcStatusDescription = SharedClass.GetStringValue("some_down")
            End If

            RaiseEvent JobDownloaded(mcKey)
        End If
    End Sub

    ''' <summary>
    ''' Turns the photo key into its list index and forwards the status, tagged with the job key.
    ''' </summary>
    Private Sub moPhotoList_StatusUpdated(tcKey As String, tcDescription As String) Handles moPhotoList.StatusUpdated
        Dim lnIndex As Integer = 0

        lnIndex = moPhotoList.IndexOf(moPhotoList.Item(tcKey))
        If lnIndex >= 0 Then
            RaiseEvent ImageDownloadStatus(lnIndex, mcKey, tcDescription)
        End If

    End Sub

    ''' <summary>
    ''' Same key-to-index mapping for thumbnails loaded by the photos themselves.
    ''' </summary>
    Private Sub moPhotoList_ThumbLoaded(tcKey As String) Handles moPhotoList.ThumbLoaded
        Dim lnIndex As Integer = 0

        lnIndex = moPhotoList.IndexOf(moPhotoList.Item(tcKey))
        If lnIndex >= 0 Then
            RaiseEvent ThumbLoaded(lnIndex, mcKey)
        End If
    End Sub
#End Region

#Region " Control Functions "
    ''' <summary>
    ''' Does nothing once thumbnails have loaded successfully. The action is set before the worker
    ''' starts because DoWork reads it.
    ''' </summary>
    Public Sub LoadThumbs()
        If Not mbThumbsLoaded Then
            lbCancel = False
            mnAction = MIG_Action.LoadThumbs
            mnStatus = MIG_Status.LoadingThumbs

            If Not loBkw.IsBusy Then loBkw.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Prepares every photo to wait, resets the counters, and starts the first batch; the rest are
    ''' started by _ImageDownloaded as slots free up. An empty list finishes at once with
    ''' JobDownloaded.
    ''' </summary>
    Public Sub DownloadAllImages(tlGetTiff As Boolean)
        lbCancel = False
        mnAction = MIG_Action.DownloadAll
        mnStatus = MIG_Status.Downloading
        Me.GetTiff = tlGetTiff

        Try
            If moPhotoList.Count > 0 Then
                Dim lnMax As Integer

                moPhotoList.PutToWait()

                lnTotalPhotos = moPhotoList.Count
                lnCurPhoto = 0

                mnPercent = 0
                mcStatusDescription = SharedClass.GetStringValue("down")
                lnMax = moPhotoList.Count - 1

                lnMax = lnMaxDownloads

                ' Batch size: with 3 photos and a cap of 5, 5 is more than 2, so all 3 start. With
                ' 10 photos, 5 start. With 6 photos, 5 is not more than 5, so 5 start.
                If lnMax > moPhotoList.Count - 1 Then lnMax = moPhotoList.Count

                For iLoad As Integer = 0 To lnMax - 1
                    moPhotoList(iLoad).LoadFinalLinkAsync(Me.GetTiff)
                    RaiseEvent ImageDownloadStatus(iLoad, mcKey, SharedClass.GetStringValue("get_lnk"))

                    If lbCancel Then Return
                Next
            Else
                mnStatus = MIG_Status.Ready
                RaiseEvent JobDownloaded(mcKey)
            End If
        Catch lEx As Exception
            SharedClass.ObmetoMsgBox(lEx, My.Application.Info.ProductName + " - Error 0001")
        End Try

    End Sub

    ''' <summary>
    ''' Starts one photo's download directly, without the final-link step. The Download action makes
    ''' its completion end the job in CheckJobStatus.
    ''' </summary>
    Public Sub DownloadImage(tnIndex As Integer)
        lbCancel = False
        mnAction = MIG_Action.Download
        mnStatus = MIG_Status.Downloading
        lnTotalPhotos = moPhotoList.Count
        lnCurPhoto = 0
        mcStatusDescription = SharedClass.GetStringValue("down")

        moPhotoList.Item(tnIndex).DownloadImage()
    End Sub

    ''' <summary>
    ''' Replaces the job name with a history entry for the destination. The first pass needs the
    ''' entry to stand as a word in the name, bounded by the start or end of the name or by
    ''' whitespace, a comma, a hyphen, "*", "+" or brackets: "Summer Trip, day 2" matches "Summer
    ''' Trip". The second pass accepts any substring, so "SummerTrip2" matches "Trip". Results pass
    ''' through AsParallel without AsOrdered, so when several entries match, which one is first is
    ''' not fixed.
    ''' </summary>
    Public Sub DetectTitle()
        If Not Destination = Nothing And Not mcName = Nothing Then
            Dim lcHistoryList As List(Of String) = loProp.GetHistoryList(Destination)
            Dim loResult As List(Of String)

            loResult = lcHistoryList.Where(Function(S As String) Regex.Match(mcName, "^" + Regex.Escape(S) + "(?=(\s+|,|-|\*|\+|\[|\]))|(?<=\s*.*(\s+|,|-|\*|\+|\[|\]))" + Regex.Escape(S) + "(?=(\s+|,|-|\*|\+|\[|\]))|(?<=\s*.*(\s+|,|-|\*|\+|\[|\]))" + Regex.Escape(S) + "$|^" + Regex.Escape(S) + "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline).Success And Not S = Nothing).AsParallel.ToList

            If loResult.Count > 0 Then
                mcName = SharedClass.NormalizeFullFileName(SharedClass.ReplaceSpecialChars(HttpUtility.UrlDecode(loResult(0))))
            Else
                loResult = lcHistoryList.Where(Function(S As String) Regex.Match(mcName, Regex.Escape(S), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Success And Not S = Nothing).AsParallel.ToList
                If loResult.Count > 0 Then
                    mcName = SharedClass.NormalizeFullFileName(SharedClass.ReplaceSpecialChars(HttpUtility.UrlDecode(loResult(0))))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Queues the job. Cancel in this state ends it as WithError without touching the worker.
    ''' </summary>
    Public Sub PutToWait()
        mnStatus = MIG_Status.Waiting
        mcStatusDescription = SharedClass.GetStringValue("wait")
    End Sub
#End Region

#Region " Tools "
    ''' <summary>
    ''' Downloads the page as text, with the timeout in milliseconds. HTTP and network errors throw,
    ''' and LoadLinks catches them.
    ''' </summary>
    Private Function GetSource2(tcLink As String, tnTimeout As Integer) As String
        Dim lcResult As String
        Dim loWeb As New ExtendedWebClient(tnTimeout)

        lcResult = loWeb.DownloadString(tcLink)

        Return lcResult
    End Function

    Private Function RefreshAgente() As String
        Dim loBrowsers As New List(Of String)
        Dim loRandom As Random

        loBrowsers.Add("Mozilla/4.0 (compatible; MSIE 7.0; Windows NT 5.1; .NET CLR 2.0.50727)")
        loBrowsers.Add("Mozilla/4.0 (compatible; MSIE 8.0; AOL 9.5; AOLBuild 4337.43; Windows NT 6.0; Trident/4.0; SLCC1; .NET CLR 2.0.50727; Media Center PC 5.0; .NET CLR 3.5.21022; .NET CLR 3.5.30729; .NET CLR 3.0.30618)")
        loBrowsers.Add("Mozilla/4.0 (compatible; MSIE 7.0; AOL 9.5; AOLBuild 4337.34; Windows NT 6.0; WOW64; SLCC1; .NET CLR 2.0.50727; Media Center PC 5.0; .NET CLR 3.5.30729; .NET CLR 3.0.30618)")
        loBrowsers.Add("Mozilla/5.0 (X11; U; Linux i686; pl-PL; rv:1.9.0.2) Gecko/20121223 Ubuntu/9.25 (jaunty) Firefox/3.8")
        loBrowsers.Add("Mozilla/5.0 (Windows; U; Windows NT 5.1; ja; rv:1.9.2a1pre) Gecko/20090402 Firefox/3.6a1pre (.NET CLR 3.5.30729)")
        loBrowsers.Add("Mozilla/5.0 (Windows; U; Windows NT 6.0; en-US; rv:1.9.1b4) Gecko/20090423 Firefox/3.5b4 GTB5 (.NET CLR 3.5.30729)")
        loBrowsers.Add("Mozilla/4.0 (compatible; MSIE 7.0; Windows NT 5.1; Avant Browser; .NET CLR 2.0.50727; MAXTHON 2.0)")
        loBrowsers.Add("Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1; WOW64; Trident/4.0; SLCC2; Media Center PC 6.0; InfoPath.2; MS-RTC LM 8)")
        loBrowsers.Add("Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.0; WOW64; Trident/4.0; SLCC1; .NET CLR 2.0.50727; Media Center PC 5.0; InfoPath.2; .NET CLR 3.5.21022; .NET CLR 3.5.30729; .NET CLR 3.0.30618)")
        loBrowsers.Add("Mozilla/4.0 (compatible; MSIE 7.0b; Windows NT 6.0)")
        loBrowsers.Add("Mozilla/4.0 (compatible; MSIE 7.0b; Windows NT 5.1; Media Center PC 3.0; .NET CLR 1.0.3705; .NET CLR 1.1.4322; .NET CLR 2.0.50727; InfoPath.1)")
        loBrowsers.Add("Opera/9.70 (Linux i686 ; U; zh-cn) Presto/2.2.0")
        loBrowsers.Add("Opera 9.7 (Windows NT 5.2; U; en)")
        loBrowsers.Add("Mozilla/5.0 (Windows; U; Windows NT 6.0; en-US; rv:1.8.1.8pre) Gecko/20070928 Firefox/2.0.0.7 Navigator/9.0RC1")
        loBrowsers.Add("Mozilla/5.0 (X11; U; Linux i686; en-US; rv:1.8.1.7pre) Gecko/20070815 Firefox/2.0.0.6 Navigator/9.0b3")
        loBrowsers.Add("Mozilla/5.0 (Windows; U; Windows NT 5.1; en) AppleWebKit/526.9 (KHTML, like Gecko) Version/4.0dp1 Safari/526.8")
        loBrowsers.Add("Mozilla/5.0 (Windows; U; Windows NT 6.0; ru-RU) AppleWebKit/528.16 (KHTML, like Gecko) Version/4.0 Safari/528.16")
        loBrowsers.Add("Opera/9.64 (X11; Linux x86_64; U; en) Presto/2.1.1")

        loRandom = New Random
        ' Random.Next excludes its upper bound, so the pick ranges over indexes 0 to Count-2.
        Return loBrowsers(loRandom.Next(0, loBrowsers.Count - 1))
    End Function

    ''' <summary>
    ''' Issues a GET with a timeout, a fixed user agent and the shared cookie container. The body is
    ''' read with StreamReader, which defaults to UTF-8 unless a byte order mark says otherwise. The
    ''' nested Using blocks close the reader, stream and response even when reading throws.
    ''' </summary>
    Private Function GetSource2(tcLink As String, tnTimeout As Integer, toHeaders As WebHeaderCollection) As String
        Dim lcResult As String
        Dim loRequest As HttpWebRequest

        loRequest = CType(WebRequest.Create(tcLink), HttpWebRequest)

        With loRequest
            .Timeout = tnTimeout
            .UserAgent = "Mozilla/5.0 (compatible; MSIE 9.0; Windows NT 6.1; Trident/5.0)"

            .CookieContainer = SharedClass.GetCookies
        End With

        Using loResponse As HttpWebResponse = loRequest.GetResponse
            Using loStream As Stream = loResponse.GetResponseStream
                Using loReader As StreamReader = New StreamReader(loStream)
                    lcResult = loReader.ReadToEnd
                End Using
            End Using

            loResponse.Close()
        End Using

        loRequest = Nothing

        Return lcResult
    End Function
#End Region

    ''' <summary>
    ''' What happens depends on the status. Downloading cancels every photo. Waiting just marks the
    ''' job. During link loading, the worker is disposed and replaced, and because the field is
    ''' WithEvents, the old worker's completion no longer reaches this job. Any DoWork still running
    ''' sees lbCancel and leaves its loops. These three cases end as WithError and raise Canceled.
    ''' </summary>
    Public Sub Cancel()
        mcError = SharedClass.GetStringValue("canceled_usr")

        If mnStatus = MIG_Status.Downloading Then
            moPhotoList.ForEach(Sub(P As Photo) P.Cancel())
            mnStatus = MIG_Status.WithError
            mcStatusDescription = mcError

            RaiseEvent Canceled(mcKey)
        ElseIf mnStatus = MIG_Status.Waiting Then
            mnStatus = MIG_Status.WithError
            mcStatusDescription = mcError

            RaiseEvent Canceled(mcKey)
        ElseIf mnStatus = MIG_Status.LoadingLinks Or mnStatus = MIG_Status.LoadingPage Then
            loBkw.Dispose()
            loBkw = Nothing
            ' The replacement worker also allows cancellation, which the worker from SetDefaults
            ' does not.
            loBkw = New BackgroundWorker
            loBkw.WorkerSupportsCancellation = True
            loBkw.WorkerReportsProgress = True

            mnStatus = MIG_Status.WithError
            mcStatusDescription = mcError

            RaiseEvent Canceled(mcKey)
        End If

        ' Set in every case. During LoadingThumbs this makes DoWork exit, and RunWorkerCompleted
        ' then raises Canceled. In Ready it stays set until the next start method clears it.
        lbCancel = True
    End Sub

    ''' <summary>
    ''' Same as Cancel, except that tbSilent True suppresses the Canceled event.
    ''' </summary>
    Public Sub Cancel(tbSilent As Boolean)
        mcError = SharedClass.GetStringValue("canceled_usr")

        If mnStatus = MIG_Status.Downloading Then
            moPhotoList.ForEach(Sub(P As Photo) P.Cancel())
            mnStatus = MIG_Status.WithError
            mcStatusDescription = mcError

            If Not tbSilent Then RaiseEvent Canceled(mcKey)
        ElseIf mnStatus = MIG_Status.Waiting Then
            mnStatus = MIG_Status.WithError
            mcStatusDescription = mcError

            If Not tbSilent Then RaiseEvent Canceled(mcKey)
        ElseIf mnStatus = MIG_Status.LoadingLinks Or mnStatus = MIG_Status.LoadingPage Then
            loBkw.Dispose()
            loBkw = Nothing
            loBkw = New BackgroundWorker
            loBkw.WorkerSupportsCancellation = True
            loBkw.WorkerReportsProgress = True

            mnStatus = MIG_Status.WithError
            mcStatusDescription = mcError

            If Not tbSilent Then RaiseEvent Canceled(mcKey)
        End If

        lbCancel = True
    End Sub

    ''' <summary>
    ''' Applies decisions recorded in the ignore list. Ordering by the Boolean puts non-integrated
    ''' items first, which are removed by key. Integrated items are then added back if no photo
    ''' already has their key.
    ''' </summary>
    Public Sub ControlIgnored()
        Dim lcIgnoreList As List(Of IgnoreItem) = (From I As IgnoreItem In moIgnoreList Order By I.Integrated).ToList

        For Each loIgnore In lcIgnoreList
            Dim lcKey As String = loIgnore.Key
            Dim loPhotos As List(Of Photo)

            If loIgnore.Integrated Then
                loPhotos = (From P As Photo In moPhotoList Where P.Key = lcKey).ToList
                If loPhotos.Count = 0 Then
                    moPhotoList.Add(loIgnore.Key, loIgnore.Source, loIgnore.Link, loIgnore.Miniature)
                End If
            Else
                moPhotoList.RemoveByKey(lcKey)
            End If
        Next
    End Sub

#Region " Icon "
    Private Sub GetIconLink(tcSource As String)
        Try
            SetWebPageIcon(GetDomain(mcMainPage, True) + "/favicon.ico")
        Catch lEx As Exception
            Dim loResult As Match
            Dim lcPath As String

            loResult = Regex.Match(tcSource, "(?<=rel=""shortcut icon"" href="")[^"",][0-9a-zA-Z#:\/\=\.\-_?]*(?="")|(?<=ref=""shortcut icon"" href="")[^"",][0-9a-zA-Z#:\/\=\.\-_?]*(?="")", RegexOptions.IgnoreCase)

            If loResult.Success Then
                Try
                    lcPath = Nothing

                    If Not loResult.Value.ToLower.StartsWith("http") Then
                        lcPath = mcMainPage.Substring(0, mcMainPage.IndexOf(":") + 1)
                        If Not loResult.Value.StartsWith("//") Then lcPath = GetDomain(mcMainPage, Not loResult.Value.StartsWith("/"))
                    End If

                    SetWebPageIcon(String.Format("{0}{1}", lcPath, loResult.Value))
                Catch lxEx As Exception
                    moWebIcon = Nothing
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A synchronous request. Any network or decoding failure throws, which is what moves
    ''' GetIconLink to its fallback.
    ''' </summary>
    Private Sub SetWebPageIcon(tcImageUrl As String)
        Dim loRequest As WebRequest = WebRequest.Create(tcImageUrl)
        Dim loResponse As HttpWebResponse = CType(loRequest.GetResponse, HttpWebResponse)

        Using loStream As Stream = loResponse.GetResponseStream
            moWebIcon = Image.FromStream(loStream)
        End Using
    End Sub
#End Region

#Region " Screenshot "
    ''' <summary>
    ''' Raises ScreenshotLoaded only for a real image. Nothing puts the placeholder back instead.
    ''' </summary>
    Private Sub loWebpage_ScreenshotLoaded(toImage As Bitmap, tcSource As String) Handles loWebpage.ScreenshotLoaded
        If Not toImage Is Nothing Then
            moScreenshot = toImage

            RaiseEvent ScreenshotLoaded(mcKey)
        Else
            moScreenshot = My.Resources.Top38
        End If
    End Sub
#End Region

    ' IDisposable
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only an explicit Dispose releases the worker and the screenshot page. The disposedValue
        ' flag makes later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If Not loBkw Is Nothing Then
                    loBkw.Dispose()
                    loBkw = Nothing
                End If

                If Not loWebpage Is Nothing Then
                    loWebpage.Dispose()
                    loWebpage = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
