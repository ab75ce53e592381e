' Tracks one picture from a gallery page: it resolves the page link to a direct image link through
' a host-specific grabber, downloads the image into a temporary ".mtmp" file, and can also fetch a
' 96x96 thumbnail. Every outward report is an event carrying mcKey, so one listener can serve many
' Photo objects. mnStatus records the current stage, and the loTm watchdog uses it to decide what
' to retry. Any progress report clears lbTimerControl, the first silent tick sets it, and the
' second silent tick acts. Callers normally resolve the link first (LoadFinalLink or
' LoadFinalLinkAsync) and then call DownloadImage, or call Cancel to abandon both stages. Option
' Compare Text makes every =, <> and Select Case string test case-insensitive, and a Nothing
' string compares equal to "", so "<> Nothing" means "non-empty".
Option Compare Text

Imports Obmeto.CommonLib.SharedClass
Imports System.ComponentModel
Imports Obmeto.ImageGrabber.Hosts
Imports Obmeto.CommonLib
Imports System.Drawing.Imaging
Imports System.Web

''' <summary>
''' Describes a photo to be downloaded
''' </summary>
<Serializable()> Public Class Photo
  Implements IDisposable

  '==============================================================
  '-- Events
  '==============================================================

  Public Event ThumbLoaded(ByVal tcKey As String)
  ''' <summary>
  ''' tcPath is the temporary file's path on success; on any failure it is Nothing and tbSuccess is
  ''' False.
  ''' </summary>
  Public Event ImageDownloaded(ByVal tcKey As String, ByVal tcPath As String, ByVal tbSuccess As Boolean)
  Public Event StatusUpdated(ByVal tcKey As String, ByVal tcDescription As String)
  Public Event FinalLinkLoaded(ByVal tcKey As String, ByVal tbSuccess As Boolean)

  '==============================================================
  '-- Local variables
  '==============================================================

  <NonSerialized()>
  Private loFic As Filing = New Filing
  Private loThumb As Image
  <NonSerialized()>
  Private WithEvents loBkw As New BackgroundWorker
  Private lbAsync As Boolean = False
  <NonSerialized()>
  Private WithEvents loHttp As HTTP
  Private lnImageLenght As Long
  ''' <summary>
  ''' Timeout in seconds; it is multiplied by 1000 wherever a callee takes milliseconds.
  ''' </summary>
  Private lnTimeout As Integer
  <NonSerialized()>
  Private WithEvents loTm As New Timer
  <NonSerialized()>
  Private WithEvents loImageShack As New Imageshack
  <NonSerialized()>
  Private WithEvents loOther As New Others
  <NonSerialized()>
  Private WithEvents loFlickr As New Flickr(20000)
  <NonSerialized()>
  Private WithEvents loUMC As New UMC
  <NonSerialized()>
  Private WithEvents loPicasa As New Picasa

  ''' <summary>
  ''' Cleared by every start and by each progress report, set by the first idle tick; a tick that
  ''' finds it already set is the one that retries or fails.
  ''' </summary>
  Private lbTimerControl As Boolean = False
  ''' <summary>
  ''' Allows exactly one automatic restart of a stalled image download before the watchdog reports
  ''' an error.
  ''' </summary>
  Private lbRetried As Boolean = False
  Private llCanceled As Boolean = False
  Private lnTries As Integer = 5
  ''' <summary>
  ''' Remembers the TIFF choice so that the watchdog can repeat LoadFinalLinkAsync with the same
  ''' argument.
  ''' </summary>
  Private llGetTiif As Boolean = False

  Private mlUseThumb As Boolean

  Public Property UseThumb() As Boolean
      Get
          Return mlUseThumb
      End Get
      Set(ByVal value As Boolean)
          mlUseThumb = value
      End Set
  End Property

  Public Property StatusDescription() As String
      Get
          Return mcStatusDescription
      End Get
      Set(ByVal value As String)
          mcStatusDescription = value
      End Set
  End Property
  Private mcStatusDescription As String

  Public ReadOnly Property [Error]() As String
      Get
          Return mcError
      End Get
  End Property
  Private mcError As String

  Public Property Status() As PHOTO_STATUS
      Get
          Return mnStatus
      End Get
      Set(ByVal value As PHOTO_STATUS)
          mnStatus = value
      End Set
  End Property
  Private mnStatus As PHOTO_STATUS

  Public ReadOnly Property Image() As Image
      Get
          Return moImage
      End Get
  End Property
  <Browsable(False)>
  Private moImage As Image

  Public ReadOnly Property Thumb() As Image
      Get
          Return moThumb
      End Get
  End Property
  <Browsable(False)>
  Private moThumb As Image


  <Browsable(False)>
  Public ReadOnly Property Key() As String
      Get
          Return mcKey
      End Get
  End Property
  Private mcKey As String

  <Browsable(False)>
  Public Property WebPage() As String
      Get
          Return mcWebPage
      End Get
      Set(ByVal value As String)
          mcWebPage = value
      End Set
  End Property
  Private mcWebPage As String

  <Browsable(False)>
  Public Property FinalLink() As String
      Get
          Return mcFinalLink
      End Get
      Set(ByVal value As String)
          mcFinalLink = value
      End Set
  End Property
  Private mcFinalLink As String

  <Browsable(False)>
  Public Property DestinationFolder() As String
      Get
          Return mcDestinationFolder
      End Get
      Set(ByVal value As String)
          mcDestinationFolder = value
      End Set
  End Property
  Private mcDestinationFolder As String

  <DisplayName("Name")>
  Public Property Name() As String
      Get
          If mcName = Nothing And mcFinalLink <> Nothing Then
              mcName = mcFinalLink.Remove(0, mcFinalLink.LastIndexOf("/"))
          End If

          Return mcName
      End Get
      Set(ByVal value As String)
          ' The test is case-insensitive here, so a value differing only in letter case leaves the
          ' stored name and the format unchanged.
          If mcName <> value Then
              ' URL-decodes the name, e.g. "my%20pic.jpg" becomes "my pic.jpg", then replaces each
              ' character not allowed in file names with a space.
              mcName = System.Web.HttpUtility.UrlDecode(value)

              For Each lcChar As Char In IO.Path.GetInvalidFileNameChars
                  mcName = Replace(mcName, lcChar, " ")
              Next

              ' The text after the last "." picks the save format: "photo.PNG" gives Png. A name
              ' without a dot is treated whole as the extension and falls to Jpeg, as do "jpeg"
              ' and any unknown extension.
              Dim lcExt = mcName.Split(".")(mcName.Split(".").GetUpperBound(0)).ToLower
              Select Case lcExt
                  Case "jpg", "JPG"
                      moImageFormat = ImageFormat.Jpeg
                  Case "bmp"
                      moImageFormat = ImageFormat.Bmp
                  Case "png"
                      moImageFormat = ImageFormat.Png
                  Case "tif", "tiff"
                      moImageFormat = ImageFormat.Tiff
                  Case "gif"
                      moImageFormat = ImageFormat.Gif
                  Case Else
                      moImageFormat = ImageFormat.Jpeg
              End Select

          End If
      End Set
  End Property
  Private mcName As String

  Private mcLink As String
  <DisplayName("Link")>
  Public Property Link() As String
      Get
          Return mcLink
      End Get
      Set(ByVal value As String)
          mcLink = value
      End Set
  End Property

  Private mcThumbnail As String
  <Browsable(False)>
  Public Property Thumbnail() As String
      Get
          Return mcThumbnail
      End Get
      Set(ByVal value As String)
          mcThumbnail = value
      End Set
  End Property

  Public ReadOnly Property FLink() As FrameLink
      Get
          ' Builds a new FrameLink from the current link and thumbnail on each read.
          Return New FrameLink(mcLink, mcThumbnail)
      End Get
  End Property

  <NonSerialized()>
  Private moImageFormat As ImageFormat

  Public ReadOnly Property ImageFormat() As Imaging.ImageFormat
      Get
          Return moImageFormat
      End Get
  End Property

  ''' <summary>
  ''' tnTimeout is in seconds and tnTries is passed unchanged to the HTTP downloader.
  ''' </summary>
  Public Sub New(ByVal tcKey As String, ByVal tnTimeout As Integer, ByVal tnTries As Integer)
    mcKey = tcKey
    mcStatusDescription = GetStringValue("ready")
    lnTimeout = tnTimeout
    loFlickr = New Flickr(lnTimeout * 1000)
    lnTries = tnTries
    loHttp = New HTTP
    loHttp.Timeout = lnTimeout
    loHttp.CancelAction = HTTP.HTTP_CancelAction.DeleteData
    loHttp.Tries = lnTries

    loTm.Interval = lnTimeout * 1000 * 2
    loTm.Enabled = False

  End Sub

      ''' <summary>
      ''' Loads the photo's thumbnail
      ''' </summary>
      Public Function LoadThumb() As Boolean
          ' An empty Thumbnail skips the Try body and ends without a Return, so the result is
          ' False and moThumb keeps its previous value.
          Try
              If mcThumbnail <> Nothing Then
                  Dim lcThumb = Trim(mcThumbnail)

                  If Not (lcThumb.ToLower.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Or lcThumb.ToLower.StartsWith("https://", StringComparison.OrdinalIgnoreCase)) Then
                      lcThumb = "http://" & lcThumb
                  End If

                  Dim loDownloader As New ExtendedWebClient(lnTimeout * 1000)
                  Dim loStream As IO.MemoryStream
                  Try
                      loStream = New IO.MemoryStream(loDownloader.DownloadData(lcThumb))
                  Catch lo As Exception
                      ' A failed download leaves the placeholder image as the thumbnail and
                      ' returns False, and the image is then not decoded.
                      moThumb = My.Resources.LoadThumbFailed_96x96
                      Return False
                  End Try
                  Dim loBmp = New Bitmap(loStream)

                  ' Images larger than 96 in either side are scaled to fit 96x96, keeping the
                  ' aspect ratio, and centred. For 200x100 the ratio is 2, so lnH = 48 and lnW =
                  ' 96, and the image is drawn at (0, 24) with size 97x49. Smaller images are kept
                  ' as they are, uncentred.
                  If loBmp.Width > 96 Or loBmp.Height > 96 Then
                      Dim lnRatio = loBmp.Width / loBmp.Height
                      Dim lnW As Integer = 96
                      Dim lnH As Integer = 96

                      If loBmp.Width > loBmp.Height Then
                          lnH = 96 / lnRatio
                      Else
                          lnW = 96 * lnRatio
                      End If

                      Dim loBitmap As New Bitmap(96, 96)
                      Dim loImage = Graphics.FromImage(loBitmap)

                      loImage.DrawImage(loBmp, CInt((96 - lnW) / 2), CInt((96 - lnH) / 2), lnW + 1, lnH + 1)
                      loImage.Dispose()
                      loBmp.Dispose()

                      moThumb = loBitmap
                  Else
                      moThumb = loBmp
                  End If

                  Return True
              End If
          Catch lo As Exception
              moThumb = My.Resources.LoadThumbFailed_96x96
              Return False
          End Try
      End Function

  ''' <summary>
  ''' BackgroundWorker raises an exception if a run is already in progress, so a second call before
  ''' completion fails.
  ''' </summary>
  Public Sub LoadThumbAsync()
    Me.mnStatus = PHOTO_STATUS.DownloadingThumb
    lbAsync = True
    loBkw.RunWorkerAsync("thumb")
  End Sub

  Private Sub loBkw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles loBkw.DoWork
    If e.Argument = "thumb" Then
      e.Result = LoadThumb()
    End If
  End Sub

  ''' <summary>
  ''' Runs when the worker finishes. The thumbnail raises ThumbLoaded only if the status is still
  ''' DownloadingThumb. A successful load after the status has changed just returns to Ready without
  ''' the event.
  ''' </summary>
  Private Sub loBkw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles loBkw.RunWorkerCompleted
    loTm.Stop()
    loTm.Enabled = False

    If Me.mnStatus = PHOTO_STATUS.DownloadingThumb And e.Result = True Then
      mnStatus = PHOTO_STATUS.Ready
      mcStatusDescription = SharedClass.GetStringValue("ready")
      RaiseEvent ThumbLoaded(mcKey)
    ElseIf e.Result = False Then
      mnStatus = PHOTO_STATUS.WithError
      ' The error text currently held in mcError becomes the visible description.
      mcStatusDescription = mcError
    Else
      mnStatus = PHOTO_STATUS.Ready
      mcStatusDescription = SharedClass.GetStringValue("ready")
    End If

    lbAsync = False
  End Sub

  ''' <summary>
  ''' Synchronous link lookup that blocks for the whole host request. It stores the result in
  ''' mcFinalLink and raises FinalLinkLoaded. On return the status is still LoadingFinalLink, and it
  ''' never becomes WithFinalLink here.
  ''' </summary>
  Public Function LoadFinalLink(ByVal tlGetTiff As Boolean) As Boolean

    Try
      mnStatus = PHOTO_STATUS.LoadingFinalLink
      mcStatusDescription = GetStringValue("get_lnk")

      llGetTiif = tlGetTiff

      ' With UseThumb set, the thumbnail URL is used as the final link and no host is contacted.
      If mlUseThumb = True Then
        mcFinalLink = mcThumbnail
      Else
        RaiseEvent StatusUpdated(mcKey, mcStatusDescription)

        If mcLink.ToLower.StartsWith("http://imageshack") Or mcLink.ToLower.StartsWith("http://www.imageshack") Then
          ' These grabbers are local variables rather than the WithEvents fields, so their
          ' LinkGrabed events never reach the handlers below. The result comes only from the
          ' return value.
          Dim loImageShack As New Imageshack

          mcFinalLink = loImageShack.GrabLink(mcLink, lnTimeout)
          ' mcError is overwritten with the host's code prefix even on success, so a non-empty
          ' mcError does not by itself mean failure.
          mcError = "1001d - " & loImageShack.Error
        ElseIf mcLink.ToLower.StartsWith("http://www.flickr.com") Then
          Dim loFlickr As New Flickr(lnTimeout * 1000)
          mcFinalLink = loFlickr.GetLastLink(mcLink)
          mcError = "1001e - " & loFlickr.Error
        ElseIf mcLink.ToLower.StartsWith("http://usemycomputer.com") Then
          Dim loUMC As New UMC
          mcFinalLink = loUMC.GrabLink(mcLink, lnTimeout)
          mcError = "1001f - " & loUMC.Error
        ElseIf mcLink.ToLower.StartsWith("https://picasaweb.google.com") Then
          Dim loPic As New Picasa
          mcFinalLink = loPic.GrabLink(mcLink, mcName, lnTimeout)
          mcError = "1001f - " & loPic.Error
        Else
          Dim loOther As New Others
          mcFinalLink = loOther.GrabLink(mcLink, lnTimeout, llGetTiif)
          mcError = "1001b - " & loOther.Error
        End If
      End If

      RaiseEvent FinalLinkLoaded(mcKey, mcFinalLink <> Nothing)
      ' Success means a non-empty final link; an empty string counts as failure.
      Return mcFinalLink <> Nothing
    Catch lo As Exception
      mcError = "1001c - " & lo.Message
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Gets the image link from image hosting sites.
  ''' </summary>
  ''' <param name="tlGetTiff">Indicates if tiff or jpeg should be downloaded</param>
  Public Sub LoadFinalLinkAsync(ByVal tlGetTiff As Boolean)

    ' A new lookup clears the cancel flag so that ImageLoaded will accept the coming result.
    llCanceled = False
    mcStatusDescription = GetStringValue("get_lnk")
    mnStatus = PHOTO_STATUS.LoadingFinalLink

    ' In UseThumb mode the result is raised at once, no watchdog runs, and the status stays
    ' LoadingFinalLink.
    If mlUseThumb = True Then
      mcFinalLink = mcThumbnail
      RaiseEvent FinalLinkLoaded(mcKey, mcFinalLink <> Nothing)
    Else
      ' Unlike the synchronous path, ImageShack is recognised by "imageshack.us" or
      ' "imageshack.com" anywhere in the link. The other hosts still need the exact prefix.
      If mcLink.ToLower.Contains("imageshack.us") Or mcLink.ToLower.Contains("imageshack.com") Then
        loImageShack.Dispose()
        loImageShack = Nothing
        loImageShack = New Imageshack
        loImageShack.GrabLinkAsync(mcLink, lnTimeout)
      ElseIf mcLink.ToLower.StartsWith("http://www.flickr.com") Then
        loFlickr.Dispose()
        loFlickr = Nothing
        loFlickr = New Flickr(lnTimeout * 1000)
        loFlickr.GetLastLinkAsync(mcLink)
      ElseIf mcLink.ToLower.StartsWith("http://usemycomputer.com") Then
        loUMC.Dispose()
        loUMC = Nothing
        loUMC = New UMC
        loUMC.GrabLinkAsync(mcLink, lnTimeout)
      ElseIf mcLink.ToLower.StartsWith("https://picasaweb.google.com") Then
        loPicasa.Dispose()
        loPicasa = Nothing
        loPicasa = New Picasa
        loPicasa.GrabLinkAsync(mcLink, mcName, lnTimeout)
      Else
        loOther.Dispose()
        loOther = Nothing
        loOther = New Others
        loOther.GrabLinkAsync(mcLink, lnTimeout, tlGetTiff)
      End If

      RaiseEvent StatusUpdated(mcKey, mcStatusDescription)

      ' The watchdog is armed only after the request is sent. With no link event, the tick handler
      ' calls this method again every two intervals until a grabber reports or Cancel runs.
      lbTimerControl = False
      loTm.Enabled = True
      loTm.Start()
    End If

  End Sub

  ''' <summary>
  ''' Image.FromStream needs its stream to stay open for the life of the image, so the caller must
  ''' not dispose tcStream while Image is in use. A stream that cannot be decoded is ignored, and
  ''' any previous image and length are kept.
  ''' </summary>
  Public Sub SetImageFromStream(ByVal tcStream As System.IO.MemoryStream)
    Try
      moImage = System.Drawing.Image.FromStream(tcStream)
      lnImageLenght = tcStream.Length

    Catch lo As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Downloads the image to a temporary file
  ''' </summary>
  Public Sub DownloadImage()
    ' The key plus the current tick count gives a temporary file name that is unique per call;
    ' CheckFile swaps it for a GUID if the file already exists.
    Dim lcGuid As String = mcKey & Now.Ticks.ToString

    llCanceled = False
    ' DownloadImage resets lbRetried, so the watchdog sets it only after calling this method for
    ' its retry.
    lbRetried = False

    ' The network is used when a final link exists or when no image was supplied through
    ' SetImageFromStream. Only an in-memory image with no link is saved directly.
    If mcFinalLink <> Nothing Or moImage Is Nothing Then
      mnStatus = PHOTO_STATUS.DownloadingImage
      ' The previous downloader is cancelled and replaced, so a late DownloadCompleted from an
      ' earlier attempt cannot reach loHttp_DownloadCompleted.
      loHttp.Cancel(HTTP.HTTP_CancelAction.DeleteData)
      loHttp.Dispose()
      loHttp = Nothing
      loHttp = New HTTP
      loHttp.Timeout = lnTimeout
      loHttp.Tries = lnTries

      lcGuid = CheckFile(lcGuid)

      mcStatusDescription = GetStringValue("loading_u") & "..."

      ' The thumbnail URL is downloaded instead when the final link has no recognised extension
      ' but the thumbnail has one, unless the final link is on imgbox.com or cocoimage.com.
      If Not CheckExtension(mcFinalLink) And CheckExtension(mcThumbnail) And Not (mcFinalLink & "").ToLower.Contains("imgbox.com") And Not (mcFinalLink & "").ToLower.Contains("cocoimage.com") Then
                  Dim lcExt = mcName.Split(".")(mcName.Split(".").Length - 1).ToLower

                  ' The thumbnail's extension is appended when the name ends differently, e.g.
                  ' name "pic" and thumbnail "t.png" give "pic.png".
                  If lcExt <> mcThumbnail.Split(".")(mcThumbnail.Split(".").Length - 1).ToLower Then
                      mcName &= "." & mcThumbnail.Split(".")(mcThumbnail.Split(".").Length - 1)
                  End If
        loHttp.DownloadFileAsync(mcThumbnail, My.Computer.FileSystem.SpecialDirectories.Temp & "\" & lcGuid & ".mtmp")
      Else
        loHttp.DownloadFileAsync(mcFinalLink, My.Computer.FileSystem.SpecialDirectories.Temp & "\" & lcGuid & ".mtmp")
      End If

      RaiseEvent StatusUpdated(mcKey, mcStatusDescription)

      lbTimerControl = False
      loTm.Enabled = True
      loTm.Start()
    Else
      ' The in-memory image is written under the bare key, without the tick suffix, in the format
      ' chosen from the name.
      moImage.Save(My.Computer.FileSystem.SpecialDirectories.Temp & "\" & mcKey & ".mtmp", moImageFormat)

      mcStatusDescription = GetStringValue("down_fin_u")
      mnStatus = PHOTO_STATUS.Downloaded

      RaiseEvent ImageDownloaded(mcKey, My.Computer.FileSystem.SpecialDirectories.Temp & "\" & mcKey & ".mtmp", True)
    End If

  End Sub

      ''' <summary>
      ''' Checks the extension of a file.
      ''' </summary>
      ''' <param name="tcLink">Link to be tested</param>
      ''' <returns>True if link contains a known extension.</returns>
      Private Function CheckExtension(ByVal tcLink As String) As Boolean
          ' Returns True only for a non-empty link containing a dot whose text after the last dot
          ' is found inside the list of valid extensions.
          Dim llRet As Boolean = False
          Dim lcValid = "jpg|jpeg|bmp|png|tiff|tif|gif"

          If tcLink <> Nothing Then
              If tcLink.Contains(".") Then
                  Dim lcExt As String
                  lcExt = Split(tcLink, ".")(Split(tcLink, ".").GetUpperBound(0)).ToLower

                  llRet = lcValid.Contains(lcExt)
              End If
          End If

          Return llRet
      End Function

      ''' <summary>
      ''' Checks if download file already exists
      ''' </summary>
      ''' <returns>GUID of a file to be saved</returns>
      Private Function CheckFile(ByVal tcGuid As String) As String
          Dim lcGuid As String = tcGuid

          ' An existing file is deleted, and deletion errors are ignored. A fresh GUID is still
          ' used, so the download never targets a name that existed at check time.
          If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.Temp & "\" & lcGuid & ".mtmp") Then
              Try
                  My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.SpecialDirectories.Temp & "\" & lcGuid & ".mtmp")
              Catch lo As Exception

              End Try
              lcGuid = Guid.NewGuid.ToString
          End If

          Return lcGuid

      End Function

  ''' <summary>
  ''' Ends the image stage: it stops the watchdog and checks that the file really decodes before
  ''' reporting success.
  ''' </summary>
  Private Sub loHttp_DownloadCompleted(ByVal tbSuccess As Boolean, ByVal tcPath As String) Handles loHttp.DownloadCompleted
    loTm.Stop()
    loTm.Enabled = False

    ' A download that completes after Cancel is reported as cancelled rather than delivered.
    If tbSuccess = True And llCanceled = False Then
      Try
        ' The status is set to Downloaded before the file check and switched to WithError if the
        ' check fails.
        mnStatus = PHOTO_STATUS.Downloaded
        mcStatusDescription = GetStringValue("down_fin_u")

        ' If TestFile's own delete fails, that exception reaches the Catch below as error 1003b.
        If TestFile(tcPath) Then
          RaiseEvent ImageDownloaded(mcKey, tcPath, True)
        Else
          mcError = "1003a - " & GetStringValue("serv_un")
          mcStatusDescription = mcError
          mnStatus = PHOTO_STATUS.WithError
          RaiseEvent ImageDownloaded(mcKey, Nothing, False)
        End If

      Catch lo As Exception
        mcError = "1003b - " & lo.Message
        mnStatus = PHOTO_STATUS.WithError
        mcStatusDescription = mcError
        RaiseEvent ImageDownloaded(mcKey, Nothing, False)
      End Try
    Else
      mnStatus = PHOTO_STATUS.WithError
      If llCanceled Then
        mcError = GetStringValue("down_cancel")
      Else
        mcError = "1003c - " & loHttp.ErrorOcurred.Message
      End If
      mcStatusDescription = mcError

      RaiseEvent ImageDownloaded(mcKey, Nothing, False)
    End If
  End Sub

  ''' <summary>
  ''' Stops whatever stage is running and always raises ImageDownloaded with failure. The status is
  ''' left unchanged.
  ''' </summary>
  Public Sub Cancel()
    ' llCanceled is set only when a download is active. A pending link lookup is abandoned instead
    ' by replacing the grabbers, which detaches their events.
    If loHttp.Status = HTTP.HTTP_Status.Working Then
      llCanceled = True
      loHttp.Cancel(HTTP.HTTP_CancelAction.DeleteData)
      loHttp.Dispose()
      loHttp = Nothing
      loHttp = New HTTP
      loHttp.Timeout = lnTimeout * 1000
      loHttp.Tries = lnTries
    End If

    loImageShack.Cancel()
    loOther.Cancel()
    loUMC.Cancel()
    loPicasa.Cancel()
    loFlickr.Cancel()

    loImageShack.Dispose()
    loImageShack = Nothing
    loImageShack = New Imageshack

    loFlickr.Dispose()
    loFlickr = Nothing
    loFlickr = New Flickr(lnTimeout * 1000)

    loUMC.Dispose()
    loUMC = Nothing
    loUMC = New UMC

    loPicasa.Dispose()
    loPicasa = Nothing
    loPicasa = New Picasa

    loOther.Dispose()
    loOther = Nothing
    loOther = New Others

    loTm.Stop()
    loTm.Enabled = False

    mcError = GetStringValue("down_cancel")
    RaiseEvent ImageDownloaded(mcKey, Nothing, False)
  End Sub

  ''' <summary>
  ''' Test if a file saved properly
  ''' </summary>
  ''' <param name="tcPath">File path</param>
  Private Function TestFile(ByVal tcPath As String) As Boolean
    ' On a file that cannot be decoded, it returns False and deletes the file. A delete error is
    ' not caught here and passes to the caller.
    Dim llRet As Boolean = True

    Try
      ' The Bitmap keeps the file open until disposed, so it is disposed at once to leave the
      ' file free for the ImageDownloaded handler. It reads through a FileStream, which opens the
      ' path as every other file access does.
      Using loFile As New IO.FileStream(tcPath, IO.FileMode.Open, IO.FileAccess.Read), loBmp As New Bitmap(loFile)
      End Using
    Catch lo As Exception
      llRet = False
      My.Computer.FileSystem.DeleteFile(tcPath)
    End Try

    Return llRet
  End Function

  Private Sub loHttp_DownloadStatusUpdated(ByVal tnPercentage As Integer, ByVal tcDescription As String) Handles loHttp.DownloadStatusUpdated
    ' Any progress clears the watchdog flag, so a download that keeps reporting is never treated
    ' as stalled.
    lbTimerControl = False
    ' The "<PERCENT>" placeholder in the localised text is replaced by the number, and a non-empty
    ' description from the downloader is appended in parentheses.
    mcStatusDescription = GetStringValue("down_percent").Replace("<PERCENT>", tnPercentage)
    If tcDescription <> "" Then
      mcStatusDescription = String.Format("{0} ({1})", mcStatusDescription, tcDescription)
    End If
    RaiseEvent StatusUpdated(mcKey, mcStatusDescription)

  End Sub

  ''' <summary>
  ''' Marks the photo as queued: the status is Ready, and only the description changes to the wait
  ''' text.
  ''' </summary>
  Public Sub PutToWait()
    mnStatus = PHOTO_STATUS.Ready
    mcStatusDescription = GetStringValue("wait")
    RaiseEvent StatusUpdated(mcKey, mcStatusDescription)
  End Sub

  Private Sub oTm_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles loTm.Tick
    ' The first tick after arming only sets the flag. Action is taken only when a whole interval
    ' passes with no progress and no completion.
    If lbTimerControl Then
      Select Case mnStatus
        Case PHOTO_STATUS.DownloadingImage
          ' The first stall restarts the download once; the second stall gives up with the
          ' host-unavailable message and fails the photo.
          If lbRetried Then
            loImageShack.Dispose()
            loImageShack = Nothing
            loImageShack = New Imageshack

            loFlickr.Dispose()
            loFlickr = Nothing
            loFlickr = New Flickr(lnTimeout * 1000)

            loUMC.Dispose()
            loUMC = Nothing
            loUMC = New UMC

            loPicasa.Dispose()
            loPicasa = Nothing
            loPicasa = New Picasa

            loOther.Dispose()
            loOther = Nothing
            loOther = New Others

            mnStatus = PHOTO_STATUS.WithError
            mcStatusDescription = GetStringValue("host_un")
            mcError = mcStatusDescription
            RaiseEvent ImageDownloaded(mcKey, Nothing, False)
          Else
            Me.DownloadImage()
            lbRetried = True
          End If
        Case PHOTO_STATUS.LoadingFinalLink
          ' A stalled lookup is restarted with fresh grabbers and the stored TIFF choice. This has
          ' no retry limit.
          LoadFinalLinkAsync(llGetTiif)
      End Select
    Else
      lbTimerControl = True
    End If
  End Sub

  ''' <summary>
  ''' Each host handler passes its own code (1005 to 1009) so that the error text shows which
  ''' grabber failed.
  ''' </summary>
  Private Sub oOther_LinkGrabed(ByVal tcLink As String, ByVal tbSuccess As Boolean) Handles loOther.LinkGrabed
    ImageLoaded("1005", tcLink, tbSuccess, loOther.Error)
  End Sub

  Private Sub oImageShack_LinkGrabed(ByVal tcLink As String, ByVal tbSuccess As Boolean) Handles loImageShack.LinkGrabed
    ImageLoaded("1006", tcLink, tbSuccess, loImageShack.Error)
  End Sub

  Private Sub oFlickr_LinkGrabed(ByVal tcLink As String, ByVal tbSuccess As Boolean) Handles loFlickr.LinkGrabed
    ImageLoaded("1007", tcLink, tbSuccess, loFlickr.Error)
  End Sub

  Private Sub oUMC_LinkGrabed(ByVal tcLink As String, ByVal tbSuccess As Boolean) Handles loUMC.LinkGrabed
    ImageLoaded("1008", tcLink, tbSuccess, loUMC.Error)
  End Sub

  Private Sub oPicasa_LinkGrabed(ByVal tcLink As String, ByVal tbSuccess As Boolean) Handles loPicasa.LinkGrabed
    ImageLoaded("1009", tcLink, tbSuccess, loPicasa.Error)
  End Sub

  ''' <summary>
  ''' Ends the asynchronous link stage. Results that arrive after a download cancel are dropped, but
  ''' the watchdog is still stopped.
  ''' </summary>
  Private Sub ImageLoaded(ByVal tcFunc As String, ByVal tcLink As String, ByVal tbSuccess As Boolean, ByVal tcError As String)
    loTm.Stop()
    loTm.Enabled = False

    If Not llCanceled Then

      If tbSuccess Then

        mnStatus = PHOTO_STATUS.WithFinalLink
        mcFinalLink = tcLink
        mcError = Nothing

        ' SetExtension reads mcFinalLink, so it must run after the new link is stored.
        SetExtension()

        RaiseEvent FinalLinkLoaded(mcKey, True)
      Else
        mnStatus = PHOTO_STATUS.WithError
        mcFinalLink = Nothing
        mcError = tcFunc & " - " & tcError
        RaiseEvent FinalLinkLoaded(mcKey, False)
      End If
    End If
  End Sub

  Private Sub SetExtension()
    ' A name without a dot first gets the link's text from its last dot onward, e.g. "pic" and
    ' ".../a.png?x=1" give "pic.png?x=1". The next step trims it again.
    If mcName.IndexOf(".") < 0 Then
      Dim lcExt As String = mcFinalLink.Substring(mcFinalLink.LastIndexOf("."), mcFinalLink.Length - mcFinalLink.LastIndexOf("."))

      mcName += lcExt
    End If

    Dim lcTemp As String() = mcFinalLink.Split("?"c)(0).Split(".")
    Dim lcCurrentExtension = lcTemp(lcTemp.GetUpperBound(0))
    If lcCurrentExtension.Contains("/") Then lcCurrentExtension = "jpg"

    ' The name keeps everything before its last dot and takes the link's extension, so
    ' "pic.png?x=1" becomes "pic.png".
    mcName = Left(mcName, mcName.LastIndexOf(".")) & "." & lcCurrentExtension

    Select Case lcCurrentExtension.ToLower
      Case "jpg", "JPG"
        moImageFormat = ImageFormat.Jpeg
      Case "bmp"
        moImageFormat = ImageFormat.Bmp
      Case "png"
        moImageFormat = ImageFormat.Png
      Case "tif", "tiff"
        moImageFormat = ImageFormat.Tiff
      Case "gif"
        moImageFormat = ImageFormat.Gif
      Case Else
        moImageFormat = ImageFormat.Jpeg
    End Select

  End Sub

  ' To detect redundant calls
  Private disposedValue As Boolean

  ' IDisposable
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    ' Only images, the watchdog and the HTTP downloader are released. The flag makes later calls
    ' do nothing.
    If Not Me.disposedValue Then
      If disposing Then

        If Not Me.moImage Is Nothing Then
          moImage.Dispose()
          moImage = Nothing
        End If

        If Not Me.moThumb Is Nothing Then
          moThumb.Dispose()
          moThumb = Nothing
        End If

        loTm.Dispose()
        loHttp.Cancel()
        loHttp.Dispose()

      End If

    End If
    Me.disposedValue = True
  End Sub

  ' This code added by Visual Basic to correctly implement the disposable pattern.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) 
    ' above.
    Dispose(True)
    GC.SuppressFinalize(Me)
    ' Forces a full garbage collection on every Dispose call.
    GC.Collect()
  End Sub

  ''' <summary>
  ''' DownloadImage, LoadFinalLinkAsync and the tick handler branch on these values. WithError is
  ''' deliberately separated from the working states.
  ''' </summary>
  Public Enum PHOTO_STATUS As Integer
    Ready = 0
    DownloadingImage = 1
    DownloadingThumb = 2
    Downloaded = 3
    WithFinalLink = 4
    LoadingFinalLink = 5
    WithError = 99
  End Enum

End Class
