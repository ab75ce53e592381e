' Keeps a queue of image-download jobs and re-raises each job's progress events as list events, so
' a listener subscribes once to the list rather than to every job. Add builds a Job from a
' main-page address and wires its ten events to private handlers that forward them unchanged. The
' exception is MainPageLoaded, which first records the job in the TempJobs list and saves it.
' Remove and Clear cancel and dispose jobs and keep that saved temp list in step. The filter
' functions pick jobs by status for whatever schedules loading and downloading.
Option Explicit On
Option Infer Off
<Serializable()> Public Class JobList(Of T)
    Inherits List(Of Job)

    ''' <summary>
    ''' Each event is raised by a forwarding handler below with the same arguments the job supplied;
    ''' the key names the job it concerns.
    ''' </summary>
    Event StatusUpdated(ByVal tcKey As String, ByVal tcDescription As String, ByVal tnPercent As Integer)
    Event MainPageLoaded(ByVal tcKey As String, ByVal tcTitle As String, ByVal tbSuccess As Boolean)
    Event TitleChanged(ByVal tcKey As String, ByVal tcTitle As String)
    Event TimeOut(ByVal tcKey As String)
    Event ThumbLoaded(ByVal tnIndex As Integer, ByVal tcKey As String)
    Event ImageDownloaded(ByVal tnIndex As Integer, ByVal tcKey As String, ByVal tcPath As String, ByVal tbSuccess As Boolean)
    Event ImageDownloadStatus(ByVal tnIndex As Integer, ByVal tcKey As String, ByVal tcDescription As String)
    Event JobDownloaded(ByVal tcKey As String)
    Event Canceled(ByVal tcKey As String)
    Event ScreenshotLoaded(ByVal tcKey As String)

    ''' <summary>
    ''' Timeout and download limit are copied once in the constructor, so later changes to the
    ''' settings object do not reach these two fields.
    ''' </summary>
    Private lnTimeout As Integer
    Private lnMaxDownloads As Integer
    ''' <summary>
    ''' The same settings object is handed to every Job this list creates.
    ''' </summary>
    Private loProp As New  CurrentAppSettings  'Properties
    Private moTempJobs As New TempJobsList

    Property TempJobs As TempJobsList
        Get
            Return moTempJobs
        End Get
        Set(ByVal value As TempJobsList)
            moTempJobs = value
        End Set
    End Property

    Sub New(ByRef toProperties As  CurrentAppSettings)
        loProp = toProperties
        lnTimeout = loProp.Timeout
        lnMaxDownloads = loProp.MaxDownloadImages
    End Sub

    Public Function Clone() As JobList(Of Job)
        Dim loFiling As New CommonLib.Filing
        Return CType(loFiling.CloneObject(Me), JobList(Of Job))
    End Function

    ''' <summary>
    ''' The lookups through Item match the first job with this key, so if a key were already present
    ''' the handlers would attach to the older job. The returned key is read from the last element,
    ''' which is the job just appended.
    ''' </summary>
    Public Overloads Function Add(ByVal tcMainPage As String) As String
        Dim lcKey As String = Nothing
        Dim loJob As New Job(tcMainPage, loProp)
        MyBase.Add(loJob)
        AddHandler Item(loJob.Key).StatusUpdated, AddressOf _StatusUpdated
        AddHandler Item(loJob.Key).MainPageLoaded, AddressOf _MainPageLoaded
        AddHandler Item(loJob.Key).TitleChanged, AddressOf _TitleChanged
        AddHandler Item(loJob.Key).TimeOut, AddressOf _TimeOut
        AddHandler Item(loJob.Key).ThumbLoaded, AddressOf _ThumbLoaded
        AddHandler Item(loJob.Key).ImageDownloaded, AddressOf _ImageDownloaded
        AddHandler Item(loJob.Key).ImageDownloadStatus, AddressOf _ImageDownloadStatus
        AddHandler Item(loJob.Key).JobDownloaded, AddressOf _JobDownloaded
        AddHandler Item(loJob.Key).Canceled, AddressOf _Canceled
        AddHandler Item(loJob.Key).ScreenshotLoaded, AddressOf _ScreenshotLoaded

        lcKey = MyBase.Item(Me.Count - 1).Key
        Return lcKey
    End Function

    Sub Remove(ByVal tcKey As String)
        ' The key match here is case-sensitive, unlike Exists; an unknown key does nothing.
        Dim loJobList As List(Of Job) = (From J As Job In Me
             Where J.Key = tcKey).ToList
        If loJobList.Count > 0 Then
            loJobList(0).Cancel(True)
            loJobList(0).Dispose()

            moTempJobs.RemoveByKey(tcKey)
            ' The temp file is deleted once no temp entries remain; otherwise the shortened list
            ' is written back.
            If moTempJobs.Count = 0 Or Me.Count = 0 Then
                moTempJobs.DeleteFile()
            Else
                moTempJobs.Save()
            End If
            ' The job leaves the list only after it is cancelled, disposed and dropped from the
            ' temp list.
            MyBase.Remove(loJobList(0))
        End If
    End Sub
    ''' <summary>
    ''' Shadows the base integer indexer with a key lookup. Get throws when no key matches. Set
    ''' replaces every element whose key matches, and does nothing if none does.
    ''' </summary>
    Default Shadows Property Item(ByVal tcKey As String) As Job
        Get
            Dim loJobList As List(Of Job) = (From J As Job In Me
                Where J.Key = tcKey).ToList
            If loJobList.Count > 0 Then
                Return loJobList(0)
            Else
                Throw New Exception("There is no job for the selected key.")
            End If
        End Get
        Set(ByVal value As Job)
            For lnX As Integer = 0 To Me.Count - 1
                If MyBase.Item(lnX).Key = tcKey Then
                    MyBase.Item(lnX) = value
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Each job is cancelled and disposed before the base list is emptied, and the saved temp file
    ''' is removed as well.
    ''' </summary>
    Public Shadows Sub Clear()
        For Each loJob As Job In Me
            loJob.Cancel(True)
            loJob.Dispose()
            loJob = Nothing
        Next
        moTempJobs.Clear()
        moTempJobs.DeleteFile()
        MyBase.Clear()
    End Sub

    Function CheckTemp() As Boolean
        Dim lbReturn As Boolean = False
        ' The saved jobs file sits beside the executable. When it is missing, the method returns
        ' False without touching moTempJobs.
        Dim lcJobsFile As String = $"{My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath).Directory.FullName}\CurrentJobs.mjobs"
        If IO.File.Exists(lcJobsFile) Then
            Dim loFiling As New CommonLib.Filing
            Try
                lbReturn = loFiling.LoadFile(lcJobsFile, moTempJobs)
            Catch ex As Exception
                lbReturn = False
            End Try
        End If
        Return lbReturn
    End Function

    Private Function LoadTemp() As Boolean
        Dim lbReturn As Boolean = False

        For Each loTemp As TempJob In moTempJobs
            Dim loJob As New Job(loTemp.MainPage, loProp)
        Next

        Return lbReturn
    End Function

    Private Sub AddTemp(ByVal toJob As Job)
        MyBase.Add(toJob)
        AddHandler Item(toJob.Key).StatusUpdated, AddressOf _StatusUpdated
        AddHandler Item(toJob.Key).MainPageLoaded, AddressOf _MainPageLoaded
        AddHandler Item(toJob.Key).TitleChanged, AddressOf _TitleChanged
        AddHandler Item(toJob.Key).TimeOut, AddressOf _TimeOut
        AddHandler Item(toJob.Key).ThumbLoaded, AddressOf _ThumbLoaded
        AddHandler Item(toJob.Key).ImageDownloaded, AddressOf _ImageDownloaded
        AddHandler Item(toJob.Key).ImageDownloadStatus, AddressOf _ImageDownloadStatus
        AddHandler Item(toJob.Key).JobDownloaded, AddressOf _JobDownloaded
        AddHandler Item(toJob.Key).Canceled, AddressOf _Canceled
        AddHandler Item(toJob.Key).ScreenshotLoaded, AddressOf _ScreenshotLoaded
        moTempJobs.Add(toJob)
    End Sub

    ''' <summary>
    ''' The forwarders from here down pass each job event straight to list subscribers.
    ''' </summary>
    Private Sub _ScreenshotLoaded(tcKey As String)
        RaiseEvent ScreenshotLoaded(tcKey)
    End Sub

    Private Sub _Canceled(tcKey As String)
        RaiseEvent Canceled(tcKey)
    End Sub

    Private Sub _JobDownloaded(tcKey As String)
        RaiseEvent JobDownloaded(tcKey)
    End Sub

    Private Sub _ImageDownloadStatus(tnIndex As Integer, tcKey As String, tcDescription As String)
        RaiseEvent ImageDownloadStatus(tnIndex, tcKey, tcDescription)
    End Sub

    Private Sub _ImageDownloaded(tnIndex As Integer, tcKey As String, tcPath As String, tbSuccess As Boolean)
        RaiseEvent ImageDownloaded(tnIndex, tcKey, tcPath, tbSuccess)
    End Sub

    Private Sub _StatusUpdated(ByVal tcKey As String, ByVal tcDescription As String, ByVal tnPercent As Integer)
        RaiseEvent StatusUpdated(tcKey, tcDescription, tnPercent)
    End Sub

    Private Sub _MainPageLoaded(ByVal tcKey As String, ByVal tcTitle As String, ByVal tbSuccess As Boolean)
        ' A job enters the temp list and is saved only when its main page has loaded, and this
        ' runs whether or not tbSuccess is true.
        moTempJobs.Add(Item(tcKey))
        moTempJobs.Save()
        RaiseEvent MainPageLoaded(tcKey, tcTitle, tbSuccess)
    End Sub

    Private Sub _TitleChanged(ByVal tcKey As String, ByVal tcTitle As String)
        RaiseEvent TitleChanged(tcKey, tcTitle)
    End Sub

    Private Sub _TimeOut(ByVal tcKey As String)
        RaiseEvent TimeOut(tcKey)
    End Sub

    Private Sub _ThumbLoaded(ByVal tnIndex As Integer, ByVal tcKey As String)
        RaiseEvent ThumbLoaded(tnIndex, tcKey)
    End Sub

    Function GetLoadingJobs() As JobList(Of Job)
        ' The new list shares the settings and holds the same Job instances. J is a Job, so the
        ' base List.Add is chosen over the string overload; no forwarding handlers are attached
        ' and nothing is put in its temp list.
        Dim loJobList As New JobList(Of Job)(loProp)
        Me.FindAll(AddressOf ReturnLoading).ForEach(Sub(J) loJobList.Add(J))
        Return loJobList
    End Function

    Function GetDownloading() As JobList(Of Job)
        Dim loJobList As New JobList(Of Job)(loProp)
        Me.FindAll(AddressOf ReturnDownloading).ForEach(Sub(J) loJobList.Add(J))
        Return loJobList
    End Function

    ''' <summary>
    ''' Returns the first Waiting job in list order, or Nothing when none is waiting.
    ''' </summary>
    Public Function NextLoading() As Job
        Return Find(AddressOf NextInLine)
    End Function

    ''' <summary>
    ''' Like NextLoading, but it skips Waiting jobs whose PhotoList is empty. Example: Waiting jobs
    ''' with 0 and then 5 photos give the second one.
    ''' </summary>
    Public Function NextToDownload() As Job
        Return Find(AddressOf NextInLineToDownload)
    End Function

    Private Function NextInLineToDownload(ByVal J As Job) As Boolean
        Return J.Status = Job.MIG_Status.Waiting And J.PhotoList.Count > 0
    End Function

    ''' <summary>
    ''' Both link loading and page loading count as loading.
    ''' </summary>
    Private Function ReturnLoading(ByVal J As Job) As Boolean
        Return J.Status = Job.MIG_Status.LoadingLinks Or J.Status = Job.MIG_Status.LoadingPage
    End Function

    Private Function ReturnDownloading(ByVal J As Job) As Boolean
        Return J.Status = Job.MIG_Status.Downloading
    End Function

    Private Function NextInLine(ByVal J As Job) As Boolean
        Return J.Status = Job.MIG_Status.Waiting
    End Function

    ''' <summary>
    ''' Comparison lowercases both sides, so "AbC" and "abc" match here even though Item would treat
    ''' them as different keys.
    ''' </summary>
    Function Exists(ByVal tcKey As String) As Boolean
        Dim loJobList As List(Of Job) = (From J As Job In Me
                Where J.Key.ToLower = tcKey.ToLower).ToList
        Return loJobList.Count > 0
    End Function

    Function ContainsMainPage(ByVal tcMainPage As String) As Boolean
        Dim loJobList As List(Of Job) = (From J As Job In Me
                Where J.MainPage.ToLower = tcMainPage.ToLower).ToList
        Return loJobList.Count > 0
    End Function

    ''' <summary>
    ''' A job counts as finished when its PhotoList is empty; GetJobsUnfinished takes exactly the
    ''' other jobs, so the two results always cover the list between them.
    ''' </summary>
    Function GetJobsFinished() As List(Of Job)
        Return (From J As Job In Me
                Where J.PhotoList.Count = 0).ToList
    End Function

    Function GetJobsUnfinished() As List(Of Job)
        Return (From J As Job In Me
                Where J.PhotoList.Count > 0).ToList
    End Function

End Class
