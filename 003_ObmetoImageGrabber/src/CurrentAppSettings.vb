' Holds the application's user options as one serializable object with change tracking. Most
' setters compare the new value with the stored one. Only on a real change do they store it, set
' the dirty flag exposed by HasChanges, and raise PropertyChanged with the property's name. Window
' geometry, statistics, cookies and timestamps are plain assignments that neither mark changes nor
' notify. Several getters repair out-of-range stored values, so a value read back from a saved
' file is still usable. Save and SaveToFile persist the whole object through Filing and clear the
' flag, and GetHistoryList merges folder names with the title history into one sorted,
' duplicate-free list.
Imports System.ComponentModel
Imports System
Imports System.IO
Imports System.XML
Imports Obmeto.CommonLib
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Marked Serializable so that serialization-based saving and cloning can treat the instance as a
''' whole, including the statistics, cookie jar and title history held in its fields.
''' </summary>
<Serializable()> <MCategory("generalopts")> Public Class CurrentAppSettings
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Raised only from OnPropertyChanged, which every tracked setter calls after the backing field
    ''' already holds the new value, so a handler that reads the property sees the updated value.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Properties"
    Private mcDefaultDestinationFolder As String
    Private mbAlowIENavigation As Boolean = False
    ''' <summary>
    ''' Dirty flag behind HasChanges. Tracked setters set it; the constructor, NoChanges and
    ''' SaveToFile clear it.
    ''' </summary>
    Private mbHasChanges As Boolean
    Private mnMaxLoadingJobs As Integer
    Private mnMaxDownloadingJobs As Integer
    ''' <summary>
    ''' The getter turns any non-positive stored value back into 5, and the setter only accepts 1 to
    ''' 100.
    ''' </summary>
    Private mnMaxDownloadImages As Integer = 5
    ''' <summary>
    ''' Nothing here means FileName and Save both fall back to Properties.mpr in the current
    ''' directory.
    ''' </summary>
    Private mcFileName As String
    Private mnTimeout As Integer = 25
    Private mbAutotag As Boolean = False
    Private mbDetectTitle As Boolean = False
    Private mbStartDownloading As Boolean = False
    Private mcIgnoreExpressions As String = String.Empty
    ''' <summary>
    ''' AddTitle and TitleHistory recreate this list if it is Nothing; the GetHistoryList overloads
    ''' read its Count directly.
    ''' </summary>
    Private moTitleHistory As List(Of String) = New List(Of String)
    Private mnGroupBy As MIG_GroupBy = MIG_GroupBy.Nothing
    Private mbRenameImages As Boolean = False
    Private mcDefaultName As String
    Private mbFilterRepeated As Boolean = True
    Private mdLastFeedBack As Date
    Private mnUpdatePeriod As SharedClass.OBMETO_UpdatePeriod = SharedClass.OBMETO_UpdatePeriod.Daily
    Private mdLastUpdateCheck As Date
    Private moStats As Statistics = New Statistics
    Private mlAlwaysLoadThroughIE As Boolean = False
    Private mcUseIEWith As String = ""
    Private mnConnectionTries As Integer = 5
    Private mnLanguage As MIG_Language = MIG_Language.English
    Private mlFilterUnrelated As Boolean = True
    Private moLocation As Point
    Private moSize As Size
    Private mlMaximized As Boolean
    ''' <summary>
    ''' Held as a string although it is initialised from CInt(0); the setter replaces any
    ''' non-numeric input with zero before storing it.
    ''' </summary>
    Private mnForumPagesPerLoad As String = CInt(0)
    Private mlDowanloadTIFF As Boolean = False
    Private mnZimbioImagesPerLoad As String = CInt(0)
    Private mnFlickrPagesPerLoad As String = CInt(0)
    Private mlSetPicasaTitleAsName As Boolean = False
    Private mlDoExploratory As Boolean = False
    Private moCookies As CookieJar = New CookieJar
    Private mlShowScreenShot As Boolean = False
    Private mlMonitorCB As Boolean = False
    ''' <summary>
    ''' Kept within 1 to 60 by both the getter and the setter of CBInterval.
    ''' </summary>
    Private mnCBInterval As Integer = 1
    Private mlStartAtLogon As Boolean = False
    Private mcHostsMonitored As String
    Private mcHostsIgnored As String
    ''' <summary>
    ''' Starts negative, so the first read through PauseCBM replaces it with 15.
    ''' </summary>
    Private mnPauseCBM As Integer = -1
    ''' <summary>
    ''' AutoDownload accepts 0 to 60, and its getter caps anything larger at 60.
    ''' </summary>
    Private mnAutoDownload As Integer = 0
#End Region

    ''' <summary>
    ''' Creates an empty Statistics on first read if none is held, so callers of this getter get an
    ''' object rather than Nothing.
    ''' </summary>
    <Browsable(False)> _
    Public Property Stats() As Statistics
        Get
            If moStats Is Nothing Then moStats = New Statistics
            Return moStats
        End Get
        Set(ByVal value As Statistics)
            moStats = value
        End Set
    End Property

    ''' <summary>
    ''' Plain assignment with no dirty flag or event; NeedsToCheckForUpdate measures the elapsed
    ''' period from this value.
    ''' </summary>
    <Browsable(False)> _
  Public Property LastUpdateCheck() As Date
        Get
            Return mdLastUpdateCheck
        End Get
        Set(ByVal value As Date)
            mdLastUpdateCheck = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid but still tracked, and it selects the interval used by
    ''' NeedsToCheckForUpdate.
    ''' </summary>
    <Browsable(False), Category("Aplication Update"), DisplayName("Update period")> _
    Public Property UpdatePeriod() As SharedClass.OBMETO_UpdatePeriod
        Get
            Return mnUpdatePeriod
        End Get
        Set(ByVal value As SharedClass.OBMETO_UpdatePeriod)
            ' Assigning the value already held is a no-op: no dirty flag and no event. The same
            ' guard appears in each tracked setter below.
            If mnUpdatePeriod <> value Then
                mnUpdatePeriod = value
                mbHasChanges = True
                OnPropertyChanged("UpdatePeriod")
            End If
        End Set
    End Property

    <MCategory("generalopts"), MDescription("ignore_repeated_images_descr"), MDisplayName("ignore_repeated_images"), DefaultValue(True)> _
    Public Property FilterRepeated() As Boolean
        Get
            Return mbFilterRepeated
        End Get
        Set(ByVal value As Boolean)
            If mbFilterRepeated <> value Then
                mbFilterRepeated = value
                mbHasChanges = True
                OnPropertyChanged("FilterRepeated")
            End If
        End Set
    End Property

    <MCategory("generalopts"), MDescription("dafaultname_descr"), MDisplayName("dafaultname")> _
    Public Property DefaultName() As String
        Get
            Return mcDefaultName
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between them counts as no change here and in the other string setters.
            If mcDefaultName <> value Then
                mcDefaultName = value
                mbHasChanges = True
                OnPropertyChanged("DefaultName")
            End If
        End Set
    End Property

    <MCategory("generalopts"), MDescription("rename_images_descr"), MDisplayName("rename_images"), DefaultValue(False)> _
    Public Property RenameImages() As Boolean
        Get
            Return mbRenameImages
        End Get
        Set(ByVal value As Boolean)
            If mbRenameImages <> value Then
                mbRenameImages = value
                mbHasChanges = True
                OnPropertyChanged("RenameImages")
            End If
        End Set
    End Property
  
    <MCategory("generalopts"), MDescription("group_by_descr"), MDisplayName("group_by"), DefaultValue(MIG_GroupBy.Nothing)> _
    Public Property GroupBy() As MIG_GroupBy
        Get
            Return mnGroupBy
        End Get
        Set(ByVal value As MIG_GroupBy)
            If mnGroupBy <> value Then
                mnGroupBy = value
                mbHasChanges = True
                OnPropertyChanged("GroupBy")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when the title was not yet in the history and has been appended. An exact
    ''' duplicate, compared case-sensitively by List.Contains, leaves the list unchanged and returns
    ''' False.
    ''' </summary>
    Function AddTitle(ByVal tcTitle As String) As Boolean
        If moTitleHistory Is Nothing Then
            moTitleHistory = New List(Of String)
        End If
        If Not moTitleHistory.Contains(tcTitle) Then
            moTitleHistory.Add(tcTitle)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the live list rather than a copy. ReadOnly only stops callers replacing it, so
    ''' anything they add or remove becomes part of the settings.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property TitleHistory() As List(Of String)
        Get
            If moTitleHistory Is Nothing Then
                moTitleHistory = New List(Of String)
            End If
            Return moTitleHistory
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property HasChanges() As Boolean
        Get
            Return mbHasChanges
        End Get
    End Property

    ''' <summary>
    ''' Reading this property has side effects: an empty value is replaced by a fixed subfolder of
    ''' My Pictures, and a missing folder is created on disk before the path is returned.
    ''' </summary>
    <MCategory("generalopts"), MDisplayName("defaultdestfolder"), MDescription("defaultdestfolder_descr"), Editor(GetType(UIEditor_FolderBrowser), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property DefaultDestinationFolder() As String
        Get
            If mcDefaultDestinationFolder = "" Then
                mcDefaultDestinationFolder = My.Computer.FileSystem.SpecialDirectories.MyPictures & "\MIG by Northwind Labs"
            End If
            If Not My.Computer.FileSystem.DirectoryExists(mcDefaultDestinationFolder) Then
                My.Computer.FileSystem.CreateDirectory(mcDefaultDestinationFolder)
            End If
            Return mcDefaultDestinationFolder
        End Get
        Set(ByVal value As String)
            If value <> mcDefaultDestinationFolder Then
                ' An empty or Nothing value skips the existence check so the folder can be
                ' cleared; the next read restores the default path.
                If value <> Nothing Then
                    If Not My.Computer.FileSystem.DirectoryExists(value) Then
                        ' Thrown before any field changes, so a rejected path leaves the old
                        ' folder, the dirty flag and listeners untouched.
                        Throw New Exception("""" & value & """ is not a valid directory.")
                    End If
                End If
                mbHasChanges = True
                mcDefaultDestinationFolder = value
                OnPropertyChanged("DefaultDestinationFolder")
            End If
        End Set
    End Property

    <MCategory("internet_connection"), MDisplayName("allow_ie"), MDescription("allow_ie_descr"), DefaultValue(False)> _
    Public Property AllowIENavigation() As Boolean
        Get
            Return mbAlowIENavigation
        End Get
        Set(ByVal value As Boolean)
            If mbAlowIENavigation <> value Then
                mbAlowIENavigation = value
                mbHasChanges = True
                OnPropertyChanged("AllowIENavigation")
            End If
        End Set
    End Property

    <MCategory("internet_connection"), MDisplayName("always_ie"), MDescription("always_ie_descr"), DefaultValue(False)> _
    Public Property AlwaysLoadThroughIE() As Boolean
        Get
            Return mlAlwaysLoadThroughIE
        End Get
        Set(ByVal value As Boolean)
            If mlAlwaysLoadThroughIE <> value Then
                mlAlwaysLoadThroughIE = value
                mbHasChanges = True
                OnPropertyChanged("AlwaysLoadThroughIE")
            End If
        End Set
    End Property

    <MCategory("internet_connection"), MDisplayName("ie_links"), MDescription("ie_links_descr"), DefaultValue(""), Editor(GetType(UIEditor_Text), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property UseIEWith() As String
        Get
            Return mcUseIEWith
        End Get
        Set(ByVal value As String)
            If mcUseIEWith <> value Then
                mcUseIEWith = value
                mbHasChanges = True
                OnPropertyChanged("UseIEWith")
            End If
        End Set
    End Property

    <MCategory("internet_connection"), MDisplayName("tries"), MDescription("tries_descr"), DefaultValue(5)> _
    Public Property ConnectionTries() As Integer
        Get
            ' A stored zero is read back as 5. The setter below silently ignores values outside 1
            ' to 100, with no event and no dirty flag, so for example 0 or 150 leave the current
            ' count in place.
            If mnConnectionTries = 0 Then mnConnectionTries = 5
            Return mnConnectionTries
        End Get
        Set(ByVal value As Integer)
            If mnConnectionTries <> value And (value > 0 And value <= 100) Then
                mnConnectionTries = value
                mbHasChanges = True
                OnPropertyChanged("ConnectionTries")
            End If
        End Set
    End Property

    <MCategory("generalopts"), MDescription("autotag_descr"), MDisplayName("autotag"), DefaultValue(False)> _
    Public Property Autotag() As Boolean
        Get
            Return mbAutotag
        End Get
        Set(ByVal value As Boolean)
            If mbAutotag <> value Then
                mbAutotag = value
                mbHasChanges = True
                OnPropertyChanged("Autotag")
            End If
        End Set
    End Property

    <MCategory("generalopts"), MDisplayName("detect_title"), MDescription("detect_title_descr"), DefaultValue(False)> _
    Public Property DetectTitle() As Boolean
        Get
            Return mbDetectTitle
        End Get
        Set(ByVal value As Boolean)
            If mbDetectTitle <> value Then
                mbDetectTitle = value
                mbHasChanges = True
                OnPropertyChanged("DetectTitle")
            End If
        End Set
    End Property

    <MCategory("generalopts"), MDisplayName("start_after_load"), MDescription("start_after_load_descr"), DefaultValue(False)> _
    Public Property StartDownloading() As Boolean
        Get
            Return mbStartDownloading
        End Get
        Set(ByVal value As Boolean)
            If mbStartDownloading <> value Then
                mbStartDownloading = value
                mbHasChanges = True
                OnPropertyChanged("StartDownloading")
            End If
        End Set
    End Property

    <MCategory("generalopts"), MDisplayName("expr_ignore"), MDescription("expr_ignore_descr"), DefaultValue(""), Editor(GetType(UIEditor_Text), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property IgnoreExpressions() As String
        Get
            Return mcIgnoreExpressions
        End Get
        Set(ByVal value As String)
            If mcIgnoreExpressions <> value Then
                mcIgnoreExpressions = value
                mbHasChanges = True
                OnPropertyChanged("IgnoreExpressions")
            End If
        End Set
    End Property

    <MCategory("internet_connection"), MDisplayName("max_jobs"), MDescription("max_jobs_descr"), Browsable(False), DefaultValue(5)> _
    Public Property MaxLoadingJobs() As Integer
        Get
            Return mnMaxLoadingJobs
        End Get
        Set(ByVal value As Integer)
            If mnMaxLoadingJobs <> value Then
                mnMaxLoadingJobs = value
                mbHasChanges = True
                OnPropertyChanged("MaxLoadingJobs")
            End If
        End Set
    End Property

    <MCategory("internet_connection"), MDisplayName("max_down_jobs"), MDescription("max_down_jobs_descr"), Browsable(False), DefaultValue(1)> _
    Public Property MaxDownloadingJobs() As Integer
        Get
            Return mnMaxDownloadingJobs
        End Get
        Set(ByVal value As Integer)
            If mnMaxDownloadingJobs <> value Then
                mnMaxDownloadingJobs = value
                mbHasChanges = True
                OnPropertyChanged("MaxDownloadingJobs")
            End If
        End Set
    End Property

    <MCategory("internet_connection"), MDisplayName("max_down_images"), MDescription("max_down_images_descr"), DefaultValue(5)> _
    Public Property MaxDownloadImages() As Integer
        Get
            ' Repairs a non-positive stored value to 5 on read. The setter accepts only 1 to 100
            ' and ignores anything else without notice.
            If mnMaxDownloadImages <= 0 Then
                mnMaxDownloadImages = 5
            End If
            Return mnMaxDownloadImages
        End Get
        Set(ByVal value As Integer)
            If mnMaxDownloadImages <> value And (value > 0 And value <= 100) Then
                mnMaxDownloadImages = value
                mbHasChanges = True
                OnPropertyChanged("MaxDownloadImages")
            End If
        End Set
    End Property

    <MCategory("internet_connection"), MDisplayName("timeout"), MDescription("timeout_descr"), DefaultValue(25)> _
    Public Property Timeout() As Integer
        Get
            Return mnTimeout
        End Get
        Set(ByVal value As Integer)
            If mnTimeout <> value Then
                mnTimeout = value
                mbHasChanges = True
                OnPropertyChanged("Timeout")
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property FileName() As String
        Get
            ' Returns the default path without storing it, so mcFileName stays Nothing and Save
            ' keeps applying the same fallback.
            If mcFileName = Nothing Then
                Return My.Computer.FileSystem.CurrentDirectory & "\Properties.mpr"
            Else
                Return mcFileName
            End If
        End Get
        Set(ByVal value As String)
            If mcFileName <> value Then
                mcFileName = value
                mbHasChanges = True
                OnPropertyChanged("FileName")
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property LastFeedback() As Date
        Get
            Return mdLastFeedBack
        End Get
        Set(ByVal value As Date)
            mdLastFeedBack = value
        End Set
    End Property

    <MCategory("generalopts"), MDisplayName("lang"), MDescription("lang_descr"), DefaultValue(MIG_Language.English)> _
    Public Property DisplayLanguage() As MIG_Language
        Get
            Return mnLanguage
        End Get
        Set(ByVal value As MIG_Language)
            If mnLanguage <> value Then
                mnLanguage = value
                ' SetLanguage runs before the dirty flag and the event, so handlers that redraw
                ' text already find the newly selected language in SharedClass.
                SetLanguage()
                mbHasChanges = True
                OnPropertyChanged("DisplayLanguage")
            End If
        End Set
    End Property

    <MCategory("generalopts"), MDisplayName("filter_unrelated"), MDescription("filter_unrelated_descr"), DefaultValue(True)> _
    Public Property FilterUnrelated() As Boolean
        Get
            Return mlFilterUnrelated
        End Get
        Set(ByVal value As Boolean)
            If mlFilterUnrelated <> value Then
                mlFilterUnrelated = value
                mbHasChanges = True
                OnPropertyChanged("FilterUnrelated")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Window state. Location, Size and Maximized are plain assignments, so moving or resizing
    ''' alone never makes HasChanges true.
    ''' </summary>
    <Browsable(False)> _
    Public Property Location() As Point
        Get
            Return moLocation
        End Get
        Set(ByVal value As Point)
            moLocation = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property Size() As Size
        Get
            Return moSize
        End Get
        Set(ByVal value As Size)
            moSize = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property Maximized() As Boolean
        Get
            Return mlMaximized
        End Get
        Set(ByVal value As Boolean)
            mlMaximized = value
        End Set
    End Property

    <MCategory("img_hosts"), MDisplayName("forum_pg_load"), MDescription("forum_pg_load_descr"), DefaultValue(CInt(0))> _
    Public Property ForumPagesPerLoad() As String
        Get
            Return mnForumPagesPerLoad
        End Get
        Set(ByVal value As String)
            ' Non-numeric text is replaced by zero converted to a string. For example, "abc" is
            ' stored as "0", while "12" is kept as typed. ZimbioImagesPerLoad and
            ' FlickrPagesPerLoad repeat this rule.
            If Not IsNumeric(value) Then
                value = CInt(0)
            End If
            If mnForumPagesPerLoad <> value Then
                mnForumPagesPerLoad = value
                mbHasChanges = True
                OnPropertyChanged("ForumPagesPerLoad")
            End If
        End Set
    End Property

    <MCategory("img_hosts"), MDisplayName("msg56"), MDescription("msg57"), DefaultValue(CInt(0))> _
    Public Property DowanloadTIFF() As Boolean
        Get
            Return mlDowanloadTIFF
        End Get
        Set(ByVal value As Boolean)
            If mlDowanloadTIFF <> value Then
                mlDowanloadTIFF = value
                mbHasChanges = True
                OnPropertyChanged("DowanloadTIFF")
            End If
        End Set
    End Property

    <MCategory("img_hosts"), MDisplayName("zimbio_img_load"), MDescription("zimbio_img_load_descr"), DefaultValue(CInt(0))> _
    Public Property ZimbioImagesPerLoad() As String
        Get
            Return mnZimbioImagesPerLoad
        End Get
        Set(ByVal value As String)
            If Not IsNumeric(value) Then
                value = CInt(0)
            End If
            If mnZimbioImagesPerLoad <> value Then
                mnZimbioImagesPerLoad = value
                mbHasChanges = True
                OnPropertyChanged("ZimbioImagesPerLoad")
            End If
        End Set
    End Property

    <MCategory("img_hosts"), MDisplayName("flickr_pg_load"), MDescription("flickr_pg_load_descr"), DefaultValue(CInt(0))> _
   Public Property FlickrPagesPerLoad() As String
        Get
            Return mnFlickrPagesPerLoad
        End Get
        Set(ByVal value As String)
            If Not IsNumeric(value) Then
                value = CInt(0)
            End If
            If mnFlickrPagesPerLoad <> value Then
                mnFlickrPagesPerLoad = value
                mbHasChanges = True
                OnPropertyChanged("FlickrPagesPerLoad")
            End If
        End Set
    End Property

    <MCategory("img_hosts"), MDisplayName("picasa_opt1"), MDescription("picasa_opt1_descr"), DefaultValue(False)> _
    Public Property SetPicasaTitleAsName() As Boolean
        Get
            Return mlSetPicasaTitleAsName
        End Get
        Set(ByVal value As Boolean)
            If mlSetPicasaTitleAsName <> value Then
                mlSetPicasaTitleAsName = value
                mbHasChanges = True
                OnPropertyChanged("SetPicasaTitleAsName")
            End If
        End Set
    End Property

    <MCategory("generalopts"), MDisplayName("explore_search"), MDescription("explore_search_descr"), DefaultValue(False)> _
    Public Property DoExploratory() As Boolean
        Get
            Return mlDoExploratory
        End Get
        Set(ByVal value As Boolean)
            If mlDoExploratory <> value Then
                mlDoExploratory = value
                mbHasChanges = True
                OnPropertyChanged("DoExploratory")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain assignment; replacing the cookie jar neither marks the settings dirty nor raises an
    ''' event.
    ''' </summary>
    <Browsable(False)> _
    Public Property Cookies() As CookieJar
        Get
            Return moCookies
        End Get
        Set(ByVal value As CookieJar)
            moCookies = value
        End Set
    End Property

    <MCategory("generalopts"), MDisplayName("show_scrshot"), MDescription("show_scrshot_descr"), DefaultValue(False)> _
    Public Property ShowScreenShot() As Boolean
        Get
            Return mlShowScreenShot
        End Get
        Set(ByVal value As Boolean)
            If mlShowScreenShot <> value Then
                mlShowScreenShot = value
                mbHasChanges = True
                OnPropertyChanged("ShowScreenShot")
            End If
        End Set
    End Property

    <MCategory("clipboard_opt"), MDisplayName("cb_monitor"), MDescription("cb_monitor_descr"), DefaultValue(False)> _
    Public Property MonitorClipboard() As Boolean
        Get
            Return mlMonitorCB
        End Get
        Set(ByVal value As Boolean)
            If mlMonitorCB <> value Then
                mlMonitorCB = value
                mbHasChanges = True
                OnPropertyChanged("MonitorClipboard")
            End If
        End Set
    End Property

    <MCategory("clipboard_opt"), MDisplayName("cb_period"), MDescription("cb_period_descr"), DefaultValue(1)> _
    Public Property CBInterval() As Integer
        Get
            ' Clamps and writes back a stored value outside 1 to 60, so a value loaded from a file
            ' is corrected on first read.
            If mnCBInterval < 1 Then
                mnCBInterval = 1
            ElseIf mnCBInterval > 60 Then
                mnCBInterval = 60
            End If
            Return mnCBInterval
        End Get
        Set(ByVal value As Integer)
            ' The change check runs before clamping. With 60 stored, setting 90 passes the check,
            ' stores 60 again, and still marks the settings dirty and raises the event. Setting 0
            ' stores 1.
            If mnCBInterval <> value Then
                If value < 1 Then
                    mnCBInterval = 1
                ElseIf value > 60 Then
                    mnCBInterval = 60
                Else
                    mnCBInterval = value
                End If
                mbHasChanges = True
                OnPropertyChanged("CBInterval")
            End If
        End Set
    End Property

    <MCategory("clipboard_opt"), MDisplayName("cb_startlogon"), MDescription("cb_startlogon_descr"), DefaultValue(False)> _
    Public Property StartAtLogon() As Boolean
        Get
            Return mlStartAtLogon
        End Get
        Set(ByVal value As Boolean)
            If mlStartAtLogon <> value Then
                mlStartAtLogon = value
                mbHasChanges = True
                OnPropertyChanged("StartAtLogon")
            End If
        End Set
    End Property

    <MCategory("clipboard_opt"), MDisplayName("hosts_mon"), MDescription("hosts_mon_descr"), DefaultValue(""), Editor(GetType(UIEditor_Text), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property HostsMonitored() As String
        Get
            Return mcHostsMonitored
        End Get
        Set(ByVal value As String)
            If mcHostsMonitored <> value Then
                mcHostsMonitored = value
                mbHasChanges = True
                OnPropertyChanged("HostsMonitored")
            End If
        End Set
    End Property

    <MCategory("clipboard_opt"), MDisplayName("hosts_ignore"), MDescription("hosts_ignore_descr"), DefaultValue(""), Editor(GetType(UIEditor_Text), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property HostsIgnored() As String
        Get
            Return mcHostsIgnored
        End Get
        Set(ByVal value As String)
            If mcHostsIgnored <> value Then
                mcHostsIgnored = value
                mbHasChanges = True
                OnPropertyChanged("HostsIgnored")
            End If
        End Set
    End Property

    <MCategory("clipboard_opt"), MDisplayName("pause_cbm"), MDescription("pause_cbm_descr"), DefaultValue(15)> _
    Public Property PauseCBM() As Integer
        Get
            ' Any negative value, including the initial -1 and negatives accepted by the unchecked
            ' setter below, reads back as 15 and is written back.
            If mnPauseCBM < 0 Then
                mnPauseCBM = 15
            End If
            Return mnPauseCBM
        End Get
        Set(ByVal value As Integer)
            If mnPauseCBM <> value Then
                mnPauseCBM = value
                mbHasChanges = True
                OnPropertyChanged("PauseCBM")
            End If
        End Set
    End Property

    <MCategory("clipboard_opt"), MDisplayName("auto_down"), MDescription("auto_down_descr"), DefaultValue(0)> _
    Public Property AutoDownload() As Integer
        Get
            ' Caps a stored value above 60. The setter only accepts 0 to 60 and ignores anything
            ' else.
            If mnAutoDownload > 60 Then mnAutoDownload = 60
            Return mnAutoDownload
        End Get
        Set(ByVal value As Integer)
            If mnAutoDownload <> value And (value >= 0 And value <= 60) Then
                mnAutoDownload = value
                mbHasChanges = True
                OnPropertyChanged("AutoDownload")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Protected so derived classes can raise the same notification. The sender is always this
    ''' instance.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

#Region "Enums"
    ''' <summary>
    ''' SetLanguage uses these numeric values as indexes into the loaded language list, so each
    ''' number must match the position of its language in that list.
    ''' </summary>
    Public Enum MIG_Language
        English = 0
        Português = 1
        Italiano = 2
        Español = 3
        Français = 4
    End Enum

    ''' <summary>
    ''' Choice stored by GroupBy; Nothing, with value 0, is the field's initial value.
    ''' </summary>
    Public Enum MIG_GroupBy
        [Nothing] = 0
        Year = 1
        Month = 2
        Day = 3
    End Enum
#End Region
    ''' <summary>
    ''' Sets the folder field directly rather than through the property, so no existence check,
    ''' event or dirty flag applies. The folder itself is created the first time the
    ''' DefaultDestinationFolder getter runs.
    ''' </summary>
    Sub New()
        mbHasChanges = False
        mcDefaultDestinationFolder = My.Computer.FileSystem.SpecialDirectories.MyPictures & "\MIG by Northwind Labs"
    End Sub

    ''' <summary>
    ''' Loads an AppSettings named MIG from its own file through Filing, passing the same key string
    ''' that SaveToFile uses. It then puts a clone of the entry at index mnLanguage into
    ''' SharedClass.SelectedLanguage. If that file does not exist, the selected language stays as it
    ''' was.
    ''' </summary>
    Sub SetLanguage()
        Dim lofile As New Filing
        Dim lotemp As New AppSettings("MIG")
        If My.Computer.FileSystem.FileExists(lotemp.FileName) Then
            lofile.LoadFile(lotemp.FileName, lotemp, "1A428022-CDE5-471B-B41F-151A7D845887")
            SharedClass.SelectedLanguage = lotemp.LanguageList(CInt(mnLanguage)).Clone
        End If
    End Sub

    ''' <summary>
    ''' Clears the dirty flag without saving, for callers that have just loaded settings or want
    ''' pending edits treated as accepted.
    ''' </summary>
    Sub NoChanges()
        mbHasChanges = False
    End Sub

    ''' <summary>
    ''' Delegates the copy to Filing.CloneObject. The Object result is implicitly converted on
    ''' return, so anything other than a CurrentAppSettings there causes an invalid cast at run
    ''' time.
    ''' </summary>
    Function Clone() As CurrentAppSettings
        Dim lofile As New Filing
        Dim lonewname As Object = lofile.CloneObject(Me)
        Return lonewname
    End Function

    Sub Save()
        ' Uses the same fallback path that the FileName getter reports, so the file read back
        ' under FileName is the one written here.
        If mcFileName = Nothing Then
            SaveToFile(My.Computer.FileSystem.CurrentDirectory & "\Properties.mpr")
        Else
            SaveToFile(mcFileName)
        End If
    End Sub

    ''' <summary>
    ''' Writing to a different path does not change mcFileName, so a later Save still targets the
    ''' original file. The dirty flag is cleared only after SaveFile returns, so if the save throws,
    ''' HasChanges stays True.
    ''' </summary>
    Sub SaveToFile(ByVal tcFileName As String)
        Dim lofile As New Filing
        lofile.SaveFile(tcFileName, Me, "1A428022-CDE5-471B-B41F-151A7D845887")
        mbHasChanges = False
    End Sub

    ''' <summary>
    ''' Compares the last check with the current time moved back by one period. For example, Daily
    ''' with the last check yesterday at 10:00 and now today at 11:00 gives yesterday 11:00 &gt;
    ''' yesterday 10:00, so True. A never-set date is the minimum Date, so it is True for all three
    ''' listed periods. Any other period returns False.
    ''' </summary>
    Function NeedsToCheckForUpdate() As Boolean
        Select Case UpdatePeriod
            Case SharedClass.OBMETO_UpdatePeriod.Daily
                Return Now.AddDays(-1) > mdLastUpdateCheck
            Case SharedClass.OBMETO_UpdatePeriod.Weekly
                Return Now.AddDays(-7) > mdLastUpdateCheck
            Case SharedClass.OBMETO_UpdatePeriod.Monthly
                Return Now.AddMonths(-1) > mdLastUpdateCheck
            Case Else
                Return False
        End Select
    End Function

    Function GetHistoryList() As List(Of String)
        Dim loList As New List(Of String)
        ' Reading DefaultDestinationFolder can create the folder and fill in the default path, so
        ' the listing below normally runs against an existing directory.
        If DefaultDestinationFolder <> Nothing Then
            loList.AddRange(My.Computer.FileSystem.GetDirectories(DefaultDestinationFolder))
            ' GetDirectories returns full paths, and everything after the last backslash is kept.
            ' For example, C:\Pics\Trip becomes Trip.
            If loList.Count > 0 Then loList = (From L As String In loList Select L.Substring(L.LastIndexOf("\") + 1, L.Length - L.LastIndexOf("\") - 1)).ToList
        End If
        If moTitleHistory.Count > 0 Then
            loList.AddRange(moTitleHistory.ToArray)
        End If
        ' Sorts the merged names and then drops duplicates, so a folder that is also a saved title
        ' appears once. The match is case-sensitive, so Trip and trip both remain.
        If loList.Count > 0 Then loList = (From L As String In loList Select L Order By L).Distinct.ToList
        Return loList
    End Function

    ''' <summary>
    ''' Lists the given folder only when it exists and never creates it. DirectoryInfo.Name already
    ''' yields the last path segment, so no trimming is needed.
    ''' </summary>
    Function GetHistoryList(ByVal tcDestinationFolder As String) As List(Of String)
        Dim loList As New List(Of String)
        If tcDestinationFolder <> Nothing Then
            If My.Computer.FileSystem.DirectoryExists(tcDestinationFolder) Then
                loList.AddRange((From D As IO.DirectoryInfo In My.Computer.FileSystem.GetDirectoryInfo(tcDestinationFolder).GetDirectories Select D.Name).ToList)
            End If
        End If
        If moTitleHistory.Count > 0 Then
            loList.AddRange(moTitleHistory.ToArray)
        End If
        ' Same merge as the parameterless overload: folder names and titles are sorted together
        ' and exact duplicates are removed.
        If loList.Count > 0 Then loList = (From L As String In loList Select L Order By L).Distinct.ToList
        Return loList
    End Function
End Class
