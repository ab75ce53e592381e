Imports System.ComponentModel

''' <summary>
''' Setters that record a real change set HasChanges, which SaveToFile clears.
''' </summary>
<Serializable()> _
Public Class AppSettings
    Implements INotifyPropertyChanged
    Implements ICloneable
    'a class to save the settings that can change in the application between sessions.
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Not serialized, so an instance rebuilt from saved data has no file name and FileName
    ''' falls back to the default path.
    ''' </summary>
    <NonSerialized()> Private mcFileName As String
    Private mcApplication As String     'Application name. This is a read only field
    Private mcLongName As String        'Full application name
    Private mcShortName As String       'Short application name
    Private mcDescription As String     'Application Description
    Private mcFTPHost As String         'FTP Host for application updates
    Private mcFTPUser As String         'FTP User for application updates
    Private mcFTPEntry As String        'FTP Entry for application updates
    ''' <summary>
    ''' Entries are kept in the order added; GetLatestVersion takes the last one, not the
    ''' highest number.
    ''' </summary>
    Private moVersions As New AppSettingsVersionCollection(Of AppSettingsVersion)   'List of versions and updates for the current application
    Private mbHasChanges As Boolean
    Private mcSetupWebLocation As String
    Private mcFTPPassword As String         'FTP Password for application updates
    Private mcCompany As String
    Private mcCopyright As String
    Private mcWebsite As String
    Private moLanguages As Languages
    Private mcUpdateInfo As String

    ''' <summary>
    ''' Update information
    ''' </summary>
    <Browsable(False)> _
    Public Property UpdateInfo() As String
        Get
            Return mcUpdateInfo
        End Get
        Set(ByVal value As String)
            mcUpdateInfo = value
        End Set
    End Property
    ''' <summary>
    ''' Path to the WEB site hosting the Setup files
    ''' </summary>
    <Browsable(False)> _
    Public Property SetupWebLocation() As String
        Get
            Return mcSetupWebLocation
        End Get
        Set(ByVal value As String)
            ' Only a real change marks the settings dirty and notifies bound controls.
            If mcSetupWebLocation <> value Then
                mcSetupWebLocation = value
                mbHasChanges = True
                OnPropertyChanged("SetupWebLocation")
            End If
        End Set
    End Property
    ''' <summary>
    ''' File name for saving the file
    ''' </summary>
    <Browsable(False)> _
    Property FileName() As String
        Get
            If mcFileName = Nothing Then
                ' Because of =, an empty name is treated like Nothing. The default depends on
                ' the current directory at the time of the call, which can change while
                ' running.
                Return My.Computer.FileSystem.CurrentDirectory & "\AppSettings.msf"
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
    ''' <summary>
    ''' Application Name
    ''' </summary>
    <Browsable(False)> _
    ReadOnly Property Application() As String
        Get
            Return mcApplication
        End Get
    End Property
    ''' <summary>
    ''' Long Application Name
    ''' </summary>
    <Browsable(False)> _
    Public Property LongName() As String
        Get
            Return mcLongName
        End Get
        Set(ByVal value As String)
            If mcLongName <> value Then
                mcLongName = value
                mbHasChanges = True
                OnPropertyChanged("LongName")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Short Application Name
    ''' </summary>
    <Browsable(False)> _
    Public Property ShortName() As String
        Get
            Return mcShortName
        End Get
        Set(ByVal value As String)
            If mcShortName <> value Then
                mcShortName = value
                mbHasChanges = True
                OnPropertyChanged("ShortName")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Application Description
    ''' </summary>
    <Browsable(False)> _
    Public Property Description() As String
        Get
            Return mcDescription
        End Get
        Set(ByVal value As String)
            If mcDescription <> value Then
                mcDescription = value
                mbHasChanges = True
                OnPropertyChanged("Description")
            End If
        End Set
    End Property
    ''' <summary>
    ''' FTP Host for application updates
    ''' </summary>
    <Browsable(False)> _
    Public Property FTPHost() As String
        Get
            Return mcFTPHost
        End Get
        Set(ByVal value As String)
            If mcFTPHost <> value Then
                mcFTPHost = value
                mbHasChanges = True
                OnPropertyChanged("FTPHost")
            End If
        End Set
    End Property
    ''' <summary>
    ''' FTP User for application updates
    ''' </summary>
    <Browsable(False)> _
    Public Property FTPUser() As String
        Get
            Return mcFTPUser
        End Get
        Set(ByVal value As String)
            If mcFTPUser <> value Then
                mcFTPUser = value
                mbHasChanges = True
                OnPropertyChanged("FTPUser")
            End If
        End Set
    End Property
    ''' <summary>
    ''' FTP Entry for application updates
    ''' </summary>
    <Browsable(False)> _
    Public Property FTPEntry() As String
        Get
            Return mcFTPEntry
        End Get
        Set(ByVal value As String)
            If mcFTPEntry <> value Then
                mcFTPEntry = value
                mbHasChanges = True
                OnPropertyChanged("FTPEntry")
            End If
        End Set
    End Property
    ''' <summary>
    ''' FTP Password for application updates
    ''' </summary>
    <Browsable(False)> _
    Public Property FTPPassword() As String
        Get
            Return mcFTPPassword
        End Get
        Set(ByVal value As String)
            mcFTPPassword = value
        End Set
    End Property
    ''' <summary>
    ''' List of Application Versions
    ''' </summary>
    <DisplayName("History"), Category("Aplication Update")> _
    Public ReadOnly Property Versions() As AppSettingsVersionCollection(Of AppSettingsVersion)
        Get
            ' Returns a copy, so changes to the returned list are not kept; use AddVersion,
            ' RemoveVersion or UpdateVersion instead.
            Return moVersions.Clone
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property HasChanges() As Boolean
        Get
            Return mbHasChanges
        End Get
    End Property
    ''' <summary>
    ''' Company under the copyrights
    ''' </summary>
    <Browsable(False)> _
    Public Property Company() As String
        Get
            Return mcCompany
        End Get
        Set(ByVal value As String)
            mcCompany = value
        End Set
    End Property
    ''' <summary>
    ''' Copyright
    ''' </summary>
    <Browsable(False)> _
    Public Property Copyright() As String
        Get
            Return mcCopyright
        End Get
        Set(ByVal value As String)
            mcCopyright = value
        End Set
    End Property
    ''' <summary>
    ''' WEB Site
    ''' </summary>
    <Browsable(False)> _
    Public Property Website() As String
        Get
            Return mcWebsite
        End Get
        Set(ByVal value As String)
            mcWebsite = value
        End Set
    End Property
    ''' <summary>
    ''' Available Languages
    ''' </summary>
    <Browsable(False)> _
    Public Property LanguageList() As Languages
        Get
            Return moLanguages
        End Get
        Set(ByVal value As Languages)
            moLanguages = value
        End Set
    End Property

    <Browsable(False)> _
    ReadOnly Property CustomerKey() As String
        Get
            ' Recomputed on every read; nothing is stored in the settings.
            Dim loCInfo As New ComputerInfo
            Return loCInfo.GetKey
        End Get
    End Property
    ''' <summary>
    ''' Create a new instance of AppSettings
    ''' </summary>
    ''' <param name="tcApplication">Name of this application</param>
    Public Sub New(ByVal tcApplication As String)
        ' Long and short names start as the application name; the version list and language
        ' list start empty.
        mcApplication = tcApplication
        mcLongName = tcApplication
        mcShortName = tcApplication
        moLanguages = New Languages
    End Sub
    ''' <summary>
    ''' Returns a copy of the current object.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim loFile As New Filing
        Return loFile.CloneObject(Me)
    End Function
    ''' <summary>
    ''' Saves the AppSettings using the filename defined in Property FileName
    ''' </summary>
    Public Sub Save()
        ' Follows the same default-path rule as the FileName getter.
        If mcFileName = Nothing Then
            SaveToFile(My.Computer.FileSystem.CurrentDirectory & "\AppSettings.msf")
        Else
            SaveToFile(mcFileName)
        End If
    End Sub
    ''' <summary>
    ''' Saves the AppSettings file to the specified location
    ''' </summary>
    ''' <param name="tcFileName">Filename to save</param>
    Public Sub SaveToFile(ByVal tcFileName As String)
        Dim loFile As New Filing
        loFile.SaveFile(tcFileName, Me, "1A428022-CDE5-471B-B41F-151A7D845887")
        ' Cleared only after SaveFile returns; if it throws, HasChanges keeps its previous
        ' value.
        mbHasChanges = False
    End Sub
    ''' <summary>
    ''' Adds a copy of a version to the version list of the current application
    ''' </summary>
    Public Sub AddVersion(ByVal toVersion As AppSettingsVersion)
        Dim loFile As New Filing
        ' A copy is stored, so later edits to toVersion do not reach the list.
        moVersions.Add(loFile.CloneObject(toVersion))
        mbHasChanges = True
    End Sub
    ''' <summary>
    ''' Removes the update located in the index tnIndex for the current application
    ''' </summary>
    ''' <param name="tnIndex">Index of the update to remove</param>
    Public Sub RemoveVersion(ByVal tnIndex As Integer)
        ' Later entries move down one position while their Index values stay the same, so
        ' afterwards Index no longer equals list position.
        moVersions.RemoveAt(tnIndex)
        mbHasChanges = True
    End Sub
    ''' <summary>
    ''' Updates the current AppSettingsVersion with index as the passed parameter
    ''' </summary>
    ''' <param name="toVersion">The version that replaces the one with the same index</param>
    Public Sub UpdateVersion(ByVal toVersion As AppSettingsVersion)
        ' Stores toVersion itself, not a copy, in place of the entry with its Index. When no entry
        ' has that Index, the list throws ArgumentOutOfRangeException.
        moVersions(moVersions.FindIndex(Function(V) V.Index = toVersion.Index)) = toVersion
        mbHasChanges = True
    End Sub
    ''' <summary>
    ''' Returns the latest commited version of the application
    ''' </summary>
    Public Function GetLatestVersion() As String
        ' Nothing when no version has been added yet.
        If moVersions.Count = 0 Then Return Nothing
        Return moVersions(moVersions.Count - 1).Version
    End Function
    ''' <summary>
    ''' Checks for program updates visible or hidden (depending on the value of tlHide)
    ''' </summary>
    ''' <param name="tlHide">Hide updater form while running</param>
    ''' <param name="tnLanguageCode">Language to use in the Application Updater</param>
    Public Sub CheckForUpdates(ByVal tlHide As Boolean, ByVal tnLanguageCode As Integer)
        ' Arguments are the quoted settings path, the language code and visible or hide, e.g.
        ' "C:\App\AppSettings.msf" 2 hide. The quotes keep a path with spaces as one argument.
        Dim lcMode As String = " visible"
        If tlHide Then
            lcMode = " hide"
        End If
        Using loProcess As New Process
            With loProcess
                .StartInfo.FileName = "Obmeto.SoftwareUpdater.exe"
                .StartInfo.Arguments = """" & FileName & """ " & tnLanguageCode & lcMode
                .Start()
            End With
        End Using
    End Sub
    Protected Sub OnPropertyChanged(ByVal name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub
End Class
