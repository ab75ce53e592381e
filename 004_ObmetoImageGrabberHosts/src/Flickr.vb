' Parses a photo album's HTML page by page into FrameLink entries, and resolves a single photo
' page to one image address. The two-argument constructor stores the first page and reads its page
' counters. Each LoadImages call appends that page's photos to Images, finds the next-page link,
' and if there is one downloads it and rereads the counters; callers repeat it until EndOfAlbum.
' GetLastLink does the photo lookup synchronously, while GetLastLinkAsync runs it on a
' BackgroundWorker and reports through LinkGrabed. Both paths share mcError.
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Web
Imports System.Net
Imports System.Text.RegularExpressions
Imports Obmeto.CommonLib
Imports System.ComponentModel

Public Class Flickr
    Implements System.IDisposable


#Region "Global Variables"
    ''' <summary>
    ''' Current page HTML, which the page parsers require; only the two-argument constructor sets it
    ''' before the first LoadImages.
    ''' </summary>
    Private lcSource As String = Nothing
    ''' <summary>
    ''' Milliseconds allowed for each request; both constructors replace this default.
    ''' </summary>
    Private lnTimeout As Integer = 20000
    ''' <summary>
    ''' Absolute address of the following page, or Nothing when SetNextPageLink finds none;
    ''' EndOfAlbum is derived from it.
    ''' </summary>
    Private lcNextPage As String = Nothing
    Private llSinglePage As Boolean = False
    ''' <summary>
    ''' Read only by RaiseLinkGrabed, so it changes what is reported rather than stopping a
    ''' download.
    ''' </summary>
    Private llCancel As Boolean = False

    Private mnCurrentPage As Integer
    Private mnTotalPages As Integer
    ''' <summary>
    ''' Nothing here clears the list, so it accumulates the photos of every page parsed so far.
    ''' </summary>
    Private moImages As New List(Of FrameLink)
    ''' <summary>
    ''' Last failure message; GetLastLink resets it at its start and sets it when the lookup throws.
    ''' </summary>
    Friend mcError As String

#End Region

#Region "Events"
    Public Event LinkGrabed(tcLink As String, tbSuccess As Boolean)
    ''' <summary>
    ''' Runs GetLastLink off the calling thread, with its DoWork and RunWorkerCompleted handlers
    ''' wired through Handles.
    ''' </summary>
    Private WithEvents loBkw As New BackgroundWorker()
#End Region


#Region "Properties"
    Public ReadOnly Property CurrentPage As Integer
        Get
            Return mnCurrentPage
        End Get
    End Property

    Public ReadOnly Property TotalPages As Integer
        Get
            Return mnTotalPages
        End Get
    End Property

    Public ReadOnly Property Images As List(Of FrameLink)
        Get
            Return moImages
        End Get
    End Property

    Public ReadOnly Property [Error] As String
        Get
            Return mcError
        End Get
    End Property


    Public ReadOnly Property EndOfAlbum As Boolean
        Get
            ' VB string equality treats Nothing and an empty string alike, so either means the
            ' end. It is also True before the first LoadImages call, because lcNextPage starts as
            ' Nothing.
            Return (lcNextPage = Nothing)
        End Get
    End Property

#End Region

#Region "Enumerators"

    Public Enum ALBUM_TYPE
        All = 0
        Miniatures = 1
        Details = 2
    End Enum

#End Region

#Region "Methods"

    Public Sub Cancel()
        ' Only sets a flag that is checked when the async lookup completes; a running download is
        ' not interrupted.
        llCancel = True
    End Sub


    ''' <summary>
    ''' Calls the class to Executes the conversion of a Album source code
    ''' </summary>
    ''' <param name="tnTimeout">Set the length of time before a page are considered to be an error.</param>
    ''' <remarks>Creates the class with only the timeout parameter (tnTimeOut)</remarks>
    Public Sub New(tnTimeout As Integer)
        ' Leaves lcSource unset, so an instance built this way is only for GetLastLink and
        ' GetLastLinkAsync.
        lnTimeout = tnTimeout
    End Sub

    ''' <summary>
    ''' Calls the class to Executes the conversion of a Flickr source code
    ''' </summary>
    ''' <param name="tcSource">Album soruce code</param>
    ''' <remarks>Use the LoadImages function to parse the album images</remarks>
    Public Sub New(tcSource As String, tnTimeout As Integer)
        lcSource = tcSource
        lnTimeout = tnTimeout
        ' The counters read 1 of 1 and keep those values when LoadInfo finds no pager.
        mnCurrentPage = 1
        mnTotalPages = 1
        LoadInfo()
    End Sub

    Public Sub LoadImages()
        ' The current page must be parsed and its next link read before lcSource is replaced by
        ' the following page.
        LoadCurrentPageImages()
        SetNextPageLink()
        If Not EndOfAlbum Then
            ' Download errors propagate out of LoadImages, since this path has no catch.
            lcSource = GetSource(lcNextPage)
            LoadInfo()
        End If
    End Sub

    Public Sub GetLastLinkAsync(tcPageLink As String)
        ' BackgroundWorker refuses a second start while busy, so only one lookup may run per
        ' instance at a time.
        loBkw.RunWorkerAsync(tcPageLink)
    End Sub


    Public Function GetLastLink(tcPageLink As String) As String
        Dim lcSource As String, loMatch As MatchCollection, laWords() As String, loLinks As List(Of String)
        Dim lcResult As String = Nothing

        mcError = Nothing
        Try
            lcSource = GetSource(tcPageLink)

            ' Each alternative captures the text after a size label up to the last comma on that
            ' line, because .* is greedy and stops at the line end.
            loMatch = Regex.Matches(lcSource, "(?<=""label"":""Small"").*(?=,)|(?<=""label"":""Medium"").*(?=,)|(?<=""label"":""Large"").*(?=,)|(?<=""label"":""original"").*(?=,)", RegexOptions.IgnoreCase)

            If loMatch.Count > 0 Then
                ' The last match in the page wins. Splitting on double quotes separates keys and
                ' values: a match like ,"url":"http:\/\/…" yields ",", "url", ":", the address and
                ' an empty tail.
                laWords = loMatch(loMatch.Count - 1).Value.Split(""""c)

                loLinks = laWords.Where(Function(C) C.Trim().ToLower().StartsWith("http")).ToList()

                ' Keeps the last quoted piece starting with http and turns the escaped \/ back
                ' into /. With no such piece, the result stays Nothing.
                If loLinks.Count > 0 Then lcResult = loLinks(loLinks.Count - 1).Trim().Replace("\/", "/")
            End If

        Catch ex As Exception
            ' Any failure, whether network or parsing, yields Nothing and leaves the message for
            ' RaiseLinkGrabed and the Error property.
            lcResult = Nothing
            mcError = ex.Message
        End Try

        Return lcResult
    End Function

#Region "Privates"

    ''' <summary>
    ''' Reads the current page from the this-page span and the total from the number in the last
    ''' pager link. Counters change only when that span is found; pager links ending in 2, 3 and 12
    ''' give TotalPages 12.
    ''' </summary>
    Private Sub LoadInfo()
        Dim loMatch As Match, loMatch2 As MatchCollection, loMatch3 As Match
        llSinglePage = True

        loMatch = Regex.Match(lcSource, "(?<=<span class=""this-page"">)\d*(?=<\/span>)", RegexOptions.IgnoreCase)
        If loMatch.Success Then
            mnCurrentPage = CInt(loMatch.Value)
            loMatch2 = Regex.Matches(lcSource, "(?<=<a class=""rapidnofollow"" data-track="").*(>\d*)(?=<\/a>)", RegexOptions.IgnoreCase)

            If loMatch2.Count > 0 Then
                ' The captured text runs up to the digits before </a>; this takes the digits after
                ' its first >.
                loMatch3 = Regex.Match(loMatch2(loMatch2.Count - 1).Value, "(?<=>)\d*", RegexOptions.IgnoreCase)
                If loMatch3.Success Then mnTotalPages = CInt(loMatch3.Value)
            End If
        End If

    End Sub

    Private Sub SetNextPageLink()
        Dim lnPosIni As Integer, lnPosEnd As Integer

        ' Cleared first so that a page without a next link ends the album.
        lcNextPage = Nothing

        lnPosIni = lcSource.ToLower.IndexOf("<a data-track=""next"" href=""")

        If lnPosIni >= 0 Then
            ' 27 is the length of the searched marker, so lnPosIni lands on the first character of
            ' the href value.
            lnPosIni += 27
            lnPosEnd = lcSource.IndexOf("""", lnPosIni)

            ' The href is site-relative, so the site root is prefixed. A quote right at lnPosIni
            ' leaves lcNextPage Nothing.
            If lnPosEnd > lnPosIni Then lcNextPage = "http://www.flickr.com" & lcSource.Substring(lnPosIni, lnPosEnd - lnPosIni)
        End If

    End Sub

    ''' <summary>
    ''' Collects three matches per photo in document order and walks them with a 1-2-3 state
    ''' counter, building one FrameLink per complete triple. The photo page link becomes ImageLink
    ''' and the img src becomes ThumbLink. A trailing incomplete triple is dropped, and pairing
    ''' relies on each photo yielding exactly these three matches.
    ''' </summary>
    Private Sub LoadCurrentPageImages()
        Dim loMatch As Match, loMatchs As MatchCollection, lnState As Integer, lcLink As String, lcImage As String = Nothing, lcName As String = Nothing, lcThumb As String = Nothing
        Dim lnAlbumType As ALBUM_TYPE = GetAlbumType()
        lnState = 1

        Select Case lnAlbumType
            Case ALBUM_TYPE.All
                loMatchs = Regex.Matches(lcSource, "(?<=<a data-track=""photo-click"" href="")[^""]*(?="")|(?<=class=""rapidnofollow""><img src="")[^""]*(?="")|(?<=""StreamView"">\s*<h4>).*(?=</h4>)", RegexOptions.IgnoreCase)

                For Each loMatch In loMatchs
                    Select Case lnState
                        Case 1
                            lcLink = String.Format("http://www.flickr.com{0}", loMatch.Value)
                            lnState = 2
                        Case 2
                            lcImage = loMatch.Value
                            lnState = 3
                        Case 3
                            lcName = loMatch.Value
                            moImages.Add(New FrameLink(lcLink, lcImage, lcName))
                            lnState = 1
                    End Select
                Next


            Case ALBUM_TYPE.Miniatures
                ' In this layout the title attribute comes before the rapidnofollow img, so the
                ' second match is the name and the third is the thumbnail.
                loMatchs = Regex.Matches(lcSource, "(?<=<a data-track=""photo-click"" href="")[^""]*(?="")|(?<=class=""rapidnofollow""><img src="")[^""]*(?="")|(?<=""\s*title="")[^""]*(?=""\s*class=""rapidnofollow"">)", RegexOptions.IgnoreCase)

                For Each loMatch In loMatchs
                    Select Case lnState
                        Case 1
                            lcLink = String.Format("http://www.flickr.com{0}", loMatch.Value)
                            lnState = 2
                        Case 2
                            lcName = loMatch.Value
                            lnState = 3
                        Case 3
                            lcImage = loMatch.Value
                            moImages.Add(New FrameLink(lcLink, lcImage, lcName))
                            lnState = 1
                    End Select
                Next
            Case Else
                ' Used for Details, where the name comes from the img alt attribute.
                loMatchs = Regex.Matches(lcSource, "(?<=<a data-track=""photo-click"" href="")[^""]*(?="")|(?<=class=""rapidnofollow""><img src="")[^""]*(?="")|(?<=alt="")[^""]*(?=""\s*class)", RegexOptions.IgnoreCase)

                For Each loMatch In loMatchs
                    Select Case lnState
                        Case 1
                            lcLink = String.Format("http://www.flickr.com{0}", loMatch.Value)
                            lnState = 2
                        Case 2
                            lcImage = loMatch.Value
                            lnState = 3
                        Case 3
                            lcName = loMatch.Value
                            moImages.Add(New FrameLink(lcLink, lcImage, lcName))
                            lnState = 1
                    End Select
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Looks at the class text just before photo-display-container clearfix. For example, class="sq
    ''' photo-display-container clearfix" captures "sq ", which trims to sq and gives Miniatures; md
    ''' gives Details, and anything else or no match gives All.
    ''' </summary>
    Private Function GetAlbumType() As ALBUM_TYPE
        Dim loMatch As Match = Regex.Match(lcSource, "(?<=class="").*(?=photo-display-container clearfix"">)", RegexOptions.IgnoreCase)

        If loMatch.Success Then
            If loMatch.Value.Trim().ToLower() = "md" Then
                Return ALBUM_TYPE.Details
            ElseIf loMatch.Value.Trim().ToLower() = "sq" Then
                Return ALBUM_TYPE.Miniatures
            Else
                Return ALBUM_TYPE.All
            End If
        Else
            Return ALBUM_TYPE.All
        End If
    End Function

    Private Function GetAlternateMatches(tcSource As String) As MatchCollection
        Dim laMatchs As MatchCollection = Nothing, lcString As String, lnPos As Integer

        Try

            lcString = Regex.Match(lcSource, "(?<=<p class=""StreamList"">).*(?=</div>)", RegexOptions.Singleline).Value

            lnPos = lcString.ToLower().IndexOf("</div>")

            If lnPos > 0 Then

                lcString = Left(lcString, lnPos)

                laMatchs = Regex.Matches(lcString, "(?<=<span class=""photo_container pc_t""><a href="")[^""][0-9a-zA-Z#:\/\=\.\-_?%&+;@]*(?="")|" &
                                    "(?<=""><img src="")[^""][0-9a-zA-Z#:\/\=\.\-_?%&+;]*(?="")|(?<=title="").*(?=""><img src="")", RegexOptions.IgnoreCase)
            End If

        Catch ex As Exception
            mcError = ex.Message
        End Try

        Return laMatchs
    End Function

    Private Function GetMatchValueBetweenIndexes(toMatchCollection As MatchCollection, tnInitialIndex As Integer, tnEndIndex As Integer) As String
        Dim loMatchList As List(Of Match)

        loMatchList = (From M As Match In toMatchCollection Where M.Index > tnInitialIndex And M.Index < tnEndIndex Select M Order By M.Index Descending).ToList

        If loMatchList.Count > 0 Then
            Return loMatchList(0).Value
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns the whole response body as text within lnTimeout milliseconds; request exceptions go
    ''' to the caller.
    ''' </summary>
    Private Function GetSource(tcLink As String) As String
        Dim lcResult As String

        Dim loWebReq As HttpWebRequest = DirectCast(WebRequest.Create(tcLink), HttpWebRequest)
        loWebReq.Timeout = lnTimeout

        Using loResp As HttpWebResponse = DirectCast(loWebReq.GetResponse(), HttpWebResponse)
            Using loStream As Stream = loResp.GetResponseStream()
                Using loReader As New StreamReader(loStream)
                    lcResult = loReader.ReadToEnd()
                End Using
            End Using

            loResp.Close()
        End Using

        Return lcResult
    End Function

    Private Sub loBkw_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles loBkw.DoWork
        ' Runs on the worker thread. GetLastLink catches its own exceptions, so e.Result is always
        ' readable in the completion handler.
        e.Result = GetLastLink(CStr(e.Argument))
    End Sub

    Private Sub loBkw_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles loBkw.RunWorkerCompleted
        ' Raised on the synchronization context that started the worker.
        RaiseLinkGrabed(CStr(e.Result))
    End Sub

    Friend Sub RaiseLinkGrabed(tcResult As String)
        If llCancel Then
            ' A cancel request overrides any result, reporting SharedClass's canceled_usr text
            ' with success False.
            RaiseEvent LinkGrabed(SharedClass.GetStringValue("canceled_usr"), False)
        ElseIf tcResult = Nothing Then
            ' No address, whether from an error or from no matching label, is reported as a
            ' failure with Nothing.
            RaiseEvent LinkGrabed(Nothing, False)
        Else
            ' Success means no error message has been recorded during this lookup.
            RaiseEvent LinkGrabed(tcResult, (mcError = Nothing))
        End If
    End Sub

#End Region

#End Region


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Setting the WithEvents field to Nothing also detaches its handlers, so
                ' GetLastLinkAsync cannot be used afterwards.
                loBkw = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
