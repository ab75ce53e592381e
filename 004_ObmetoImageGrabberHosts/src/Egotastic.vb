' Collects the image links of one gallery on the site by walking its photo pages one after another
' on a background worker. The constructor loads the given page once and takes the start link and a
' file-name-safe gallery title from it. BrowseAsync then clears Links and starts the worker, whose
' DoWork runs Browse. Browse follows each page's next link recursively and stops when there is
' none, when the gallery title changes, or when Cancel has set the flag. Status and
' StatusDescription are updated from the worker's events, so callers poll them while Links fills.
Imports System.Text.RegularExpressions

Public Class Egotastic

    Private Shared ccWebPage As String = "http://egotastic.com"

    ''' <summary>
    ''' Page where Browse starts: the full-size link found by the constructor, or the link passed in
    ''' when none was found.
    ''' </summary>
    Private lcStartLink As String
    Private lnTimeout As Integer = 10000
    Private WithEvents loBkw As ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Gallery title read by the first Browse step and compared against every later page. It is
    ''' separate from mcGalleryTitle, which is the cleaned title from the constructor.
    ''' </summary>
    Private lcGalleryTitle As String = ""
    Private lnCurrentPic As Integer = 0
    ''' <summary>
    ''' Read only from the first page and reused in all later status text. It is -1 if that page
    ''' lacks the count.
    ''' </summary>
    Private lnTotalPics As Integer = 10
    ''' <summary>
    ''' Cleared by BrowseAsync and checked only at the start of each Browse call, so the page being
    ''' read still finishes and the links gathered so far stay in Links.
    ''' </summary>
    Private llCancel As Boolean = False

    Private mnStatus As EGOTASTIC_STATUS

    Public ReadOnly Property Status() As EGOTASTIC_STATUS
        Get
            Return mnStatus
        End Get
    End Property
    
    ''' <summary>
    ''' Filled from the worker thread. BrowseAsync replaces it with a new list, so a reference taken
    ''' earlier keeps the old list.
    ''' </summary>
    Public Property Links As New List(Of ImageGrabber.Hosts.FrameLink)
    Private mcStatusDescr As String = ""

    Public ReadOnly Property StatusDescription As String
        Get
            Return mcStatusDescr
        End Get
    End Property

    Private mcGalleryTitle As String
    Public ReadOnly Property GalleryTitle As String
        Get
            Return mcGalleryTitle
        End Get
    End Property
    
    Public Sub New(tcLink As String, tnTimeout As Integer)

        lnTimeout = tnTimeout
        Dim lcSource As String

        'Get the page link to the first foto
        lcSource = GetSource(tcLink)
        lcStartLink = GetFullSizeLink(tcLink, lcSource)
        ' The raw page title is URL-decoded, its HTML entities are replaced, and it is then
        ' normalized for use as a file name.
        mcGalleryTitle = CommonLib.SharedClass.NormalizeFullFileName(Me.ReplaceSpecialChars(System.Web.HttpUtility.UrlDecode(Me.GetPageTitle(lcSource))))

        'Initialize the backgroundworker
        loBkw = New ComponentModel.BackgroundWorker
        loBkw.WorkerSupportsCancellation = True
        ' Both flags are needed: SetStatus calls ReportProgress, which throws unless progress
        ' reporting is enabled.
        loBkw.WorkerReportsProgress = True

    End Sub

    ''' <summary>
    ''' Go through the links to get the links of each photo
    ''' </summary>
    Public Sub BrowseAsync()

        mcStatusDescr = String.Format(CommonLib.SharedClass.GetStringValue("msg53"), "Egotastic")
        mnStatus = EGOTASTIC_STATUS.Browsing
        Links = New List(Of FrameLink)
        llCancel = False
        ' RunWorkerAsync throws while the worker is still busy, so calling BrowseAsync again
        ' before Status returns to Stopped fails.
        loBkw.RunWorkerAsync()

    End Sub

    Public Sub Cancel()

        llCancel = True

    End Sub

    Private Function GetPageTitle(tcSource As String) As String

        Dim oMatch As Match
        Dim lcReturn As String

        ' The earliest place in the source matching a meta title or any title-element form wins.
        ' The later alternatives allow whitespace around the title text.
        oMatch = Regex.Match(tcSource, "(?<=<meta name=""title"" content="").*(?=""/>)|(?<=<title>).*(?=</title>)|(?<=<title>\s).*\s(?=</title>)|(?<=<title>\s*).*\s*(?=</title>)", RegexOptions.IgnoreCase)
        lcReturn = oMatch.Value.Trim()

        If lcReturn <> Nothing Then

            ' For example, "A/B" becomes "A B".
            For Each lcChar In IO.Path.GetInvalidFileNameChars 'just to be extra-safe
                lcReturn = Replace(lcReturn, lcChar, " ")
            Next

        End If

        ' A blank result falls back to the localized default job name.
        If Trim(lcReturn) = Nothing Then lcReturn = CommonLib.SharedClass.GetStringValue("new_job")
        Return Trim(lcReturn)

    End Function

    Private Function GetFullSizeLink(tcLink As String, tcSource As String) As String

        Dim oMatch As Match

        ' Takes the href ending in "full-size/" that directly precedes the "view full size" alt
        ' text.
        oMatch = Regex.Match(tcSource, "(?<=href="")[^""]*(full-size/)(?="" alt=""view full size)", RegexOptions.IgnoreCase)
        If oMatch.Success Then
            Return oMatch.Value
        Else
            Return tcLink
        End If

    End Function

    ''' <summary>
    ''' The first page is the only one that sets the gallery title and total count. It skips the
    ''' same-gallery check because there is nothing to compare against yet.
    ''' </summary>
    Private Sub Browse()

        If llCancel Then Return

        Dim lcUrl As String
        Dim lcLinksSource As String
        Dim lcNextLink As String
        Dim lcTitle As String

        'Get the source code of the foto link, where we can find the title and the next link
        lcLinksSource = GetSource(lcStartLink)
        lcUrl = GetImgLink(lcLinksSource)
        lcTitle = GetImgTitle(lcLinksSource)
        lcGalleryTitle = GetGalTitle(lcLinksSource)
        lnCurrentPic = GetCurrentPicNum(lcLinksSource)
        lnTotalPics = GetTotalPicNum(lcLinksSource)

        Links.Add(New FrameLink(lcUrl, lcUrl, lcTitle))
        ' With current 3 and total 12, the text becomes "3", the msg54 string, then "12", appended
        ' to the site message by SetStatus.
        SetStatus(String.Format("{0} {1} {2}", lnCurrentPic.ToString(), CommonLib.SharedClass.GetStringValue("msg54"), lnTotalPics.ToString()))

        'Call recursively, while there is a next link
        lcNextLink = GetNextLink(lcLinksSource)

        If lcNextLink <> "" Then
            ' Each page adds one nested call, so the stack depth grows with the gallery length.
            Browse(lcNextLink)
        End If

    End Sub

    Private Sub Browse(tcLink As String)

        If llCancel Then Return

        Dim lcUrl As String
        Dim lcLinksSource As String
        Dim lcNextLink As String
        Dim lcTitle As String

        'Get the source code of the foto link, where we can find the title and the next link
        lcLinksSource = GetSource(tcLink)

        ' Ends the walk when the next link leads out of the gallery. Titles are compared trimmed
        ' and case-insensitively.
        If lcGalleryTitle.Trim().ToLower() <> GetGalTitle(lcLinksSource).Trim().ToLower() Then 'check if the link is from same gallery
            Return
        End If

        lcUrl = GetImgLink(lcLinksSource)
        lcTitle = GetImgTitle(lcLinksSource)
        lnCurrentPic = GetCurrentPicNum(lcLinksSource)

        Links.Add(New FrameLink(lcUrl, lcUrl, lcTitle))
        SetStatus(String.Format("{0} {1} {2}", lnCurrentPic.ToString(), CommonLib.SharedClass.GetStringValue("msg54"), lnTotalPics.ToString()))

        'Call recursively, while there is a next link
        lcNextLink = GetNextLink(lcLinksSource)

        If lcNextLink <> "" Then
            Browse(lcNextLink)
        End If

    End Sub

    ''' <summary>
    ''' Progress percentage is always 0; only the text in UserState carries information, and
    ''' loBkw_ProgressChanged stores it.
    ''' </summary>
    Private Sub SetStatus(tcStatus As String)
        If tcStatus = "" Then
            loBkw.ReportProgress(0, String.Format(CommonLib.SharedClass.GetStringValue("msg53"), "Egotastic"))
        Else
            loBkw.ReportProgress(0, String.Format("{0} - {1}", String.Format(CommonLib.SharedClass.GetStringValue("msg53"), "Egotastic"), tcStatus))
        End If
    End Sub

    Private Function GetCurrentPicNum(tcSource As String) As Integer

        Dim oMatch As Match
        oMatch = Regex.Match(tcSource, "(?<=class=""xof"">)\d*", RegexOptions.IgnoreCase)

        If oMatch.Success Then
            Return CInt(oMatch.Value)
        Else
            ' -1 marks a page without the counter.
            Return -1
        End If

    End Function

    Private Function GetTotalPicNum(tcSource As String) As Integer

        Dim oMatch As Match
        oMatch = Regex.Match(tcSource, "(?<=class=""ofy"">)\d*", RegexOptions.IgnoreCase)

        If oMatch.Success Then
            Return CInt(oMatch.Value)
        Else
            Return -1
        End If

    End Function

    Private Function GetImgLink(tcSource As String) As String

        Dim oMatch As Match

        ' Image URL is the src attribute that directly precedes class="attachment.
        oMatch = Regex.Match(tcSource, "(?<=src="")[^""]*(?="" class=""attachment)", RegexOptions.IgnoreCase)
        If oMatch.Success Then
            Return oMatch.Value
        Else
            Return ""
        End If

    End Function

    Private Function GetImgTitle(tcSource As String) As String

        Dim oMatch As Match

        ' Title comes from the first meta tag whose property ends in ":description".
        oMatch = Regex.Match(tcSource, "(?<=:description"" content="")[^""]*(?="")", RegexOptions.IgnoreCase)
        If oMatch.Success Then
            Return CommonLib.SharedClass.NormalizeFullFileName(Me.ReplaceSpecialChars(System.Web.HttpUtility.UrlDecode(oMatch.Value.Trim())))
        Else
            Return ""
        End If

    End Function

    Private Function ReplaceSpecialChars(tcString As String) As String
        Dim lcReturn = tcString

        If lcReturn <> Nothing Then
            lcReturn = lcReturn.Replace("&gt;", ">")
            lcReturn = lcReturn.Replace("&lt;", "<")
            lcReturn = lcReturn.Replace("&quot;", """")
            lcReturn = lcReturn.Replace("&apos;", "'")
            ' &amp; is decoded after the named entities, so "&amp;lt;" becomes "&lt;" rather than
            ' "<".
            lcReturn = lcReturn.Replace("&amp;", "&")
            lcReturn = lcReturn.Replace("&#39;", "'")
            lcReturn = lcReturn.Replace("&#8217;", "'")
        End If

        Return lcReturn

    End Function

    Private Function GetGalTitle(tcSource As String) As String

        Dim oMatch As Match

        ' Takes the text after <title> up to the first "|". For example, "<title>Beach Day |
        ' Site</title>" gives "Beach Day".
        oMatch = Regex.Match(tcSource, "(?<=<title>)[^|]*(?=|)", RegexOptions.IgnoreCase)
        If oMatch.Success Then
            Return System.Web.HttpUtility.UrlDecode(oMatch.Value.Trim())
        Else
            Return ""
        End If

    End Function

    Private Function GetNextLink(tcSource As String) As String

        Dim oMatchCol As MatchCollection
        Dim oMatch As Match
        Dim lcValue As String

        ' Singleline lets .* span line breaks between the next-arrow and previous-arrow blocks.
        ' The first double-quoted value inside that span is taken as the next link.
        oMatchCol = Regex.Matches(tcSource, "(?<=<div class=""imgnext arrw"">).*(?= <div class=""imgprev arrw"">)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If oMatchCol.Count > 0 Then
            lcValue = oMatchCol(0).Value.Trim().Replace(vbCrLf, " ").Replace(vbLf, " ")
            oMatch = Regex.Match(lcValue, "(?<="")[^""]*(?="")", RegexOptions.IgnoreCase)
            If oMatch.Success Then
                Return oMatch.Value
            End If
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Get the source code of the webpage given in tcLink
    ''' </summary>
    ''' <param name="tcLink">Url to the webpage</param>
    ''' <returns>Source code</returns>
    Private Function GetSource(tcLink As String) As String
        Dim lcSource As String

        ' A new Webpage is created and disposed for each fetch, all using the same timeout.
        Using loWebPage = New CommonLib.Webpage(tcLink, lnTimeout)
            lcSource = loWebPage.GetSource(tcLink, lnTimeout)
        End Using

        Return lcSource

    End Function

#Region "Backgroundworker"

    Private Sub loBkw_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles loBkw.DoWork

        Browse()

    End Sub

    Private Sub loBkw_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles loBkw.ProgressChanged

        mcStatusDescr = CStr(e.UserState)

    End Sub

    Private Sub loBkw_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles loBkw.RunWorkerCompleted

        ' Runs however the work ends, so Status returns to Stopped after completion, cancellation
        ' or an error alike.
        mnStatus = EGOTASTIC_STATUS.Stopped

    End Sub

#End Region

    Public Enum EGOTASTIC_STATUS As Integer
        Stopped = 0
        Browsing = 1
    End Enum

End Class
