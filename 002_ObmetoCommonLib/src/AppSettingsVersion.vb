Imports System.ComponentModel

''' <summary>
''' One entry of the version history. Index is fixed at construction and
''' AppSettings.UpdateVersion finds the entry to replace by it.
''' </summary>
<Serializable()> _
Public Class AppSettingsVersion
    Private mnIndex As Integer          'Index of Version
    Private mcApplication As String     'Application name. This is a read only field
    Private mdVersionDate As Date       'Version date. Usually this is the official date of release
    Private mnAppVersion As Integer     'Version number
    Private mnAppChange As Integer      'Change number
    Private mnAppCorrection As Integer  'Correction number
    Private mcDescription As String     'Version short description
    Private mbHasChanges As Boolean     'Flag that indicates if this version has changed since it was last saved.

    ''' <summary>
    ''' Version index.
    ''' </summary>
    <DisplayName(" ")> _
    Public ReadOnly Property Index() As Integer
        Get
            Return mnIndex
        End Get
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
    ''' Date when the current version was released
    ''' </summary>
    <DisplayName("Date"), [ReadOnly](True)> _
    Public Property VersionDate() As Date
        Get
            Return mdVersionDate
        End Get
        Set(ByVal value As Date)
            ' ReadOnly(True) only locks the property grid; code can still set the date, which
            ' marks the version changed.
            If mdVersionDate <> value Then
                mdVersionDate = value
                mbHasChanges = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Version Number
    ''' </summary>
    <[ReadOnly](True), DisplayName("Version")> _
    Public ReadOnly Property Version() As String
        Get
            ' Built from the three numbers, e.g. 2, 3 and 1 give "2.3.1"; there is no padding,
            ' so Item("2.3.01") finds nothing.
            Return mnAppVersion & "." & mnAppChange & "." & mnAppCorrection
        End Get
    End Property
    ''' <summary>
    ''' Version Number
    ''' </summary>
    <Browsable(False)> _
    Public Property AppVersion() As Integer
        Get
            Return mnAppVersion
        End Get
        Set(ByVal value As Integer)
            If mnAppVersion <> value Then
                mnAppVersion = value
                mbHasChanges = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Change number of the current version
    ''' </summary>
    <Browsable(False)> _
    Public Property AppChange() As Integer
        Get
            Return mnAppChange
        End Get
        Set(ByVal value As Integer)
            If mnAppChange <> value Then
                mnAppChange = value
                mbHasChanges = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Internal Correction number for the current version change.
    ''' This number will be updated whenever you change information in the version.
    ''' </summary>
    <Browsable(False)> _
    Public Property AppCorrection() As Integer
        Get
            Return mnAppCorrection
        End Get
        Set(ByVal value As Integer)
            If mnAppCorrection <> value Then
                mnAppCorrection = value
                mbHasChanges = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Version short description.
    ''' </summary>
    <[ReadOnly](True), DisplayName("Description")> _
    Public Property Description() As String
        Get
            Return mcDescription
        End Get
        Set(ByVal value As String)
            If mcDescription <> value Then
                mcDescription = value
                mbHasChanges = True
            End If
        End Set
    End Property
    <Browsable(False)> _
    ReadOnly Property HasChanges() As Boolean
        Get
            Return mbHasChanges
        End Get
    End Property
    ''' <summary>
    ''' A new version starts as 0.1.0 dated today; AppVersion and AppCorrection keep their
    ''' default of 0.
    ''' </summary>
    Public Sub New(ByVal tcApplication As String, ByVal tnIndex As Integer)
        mcApplication = tcApplication
        mnIndex = tnIndex
        mnAppChange = 1
        mdVersionDate = Today
    End Sub
    ''' <summary>
    ''' Makes a copy of the current AppSettingsVersion
    ''' </summary>
    Public Function Clone() As AppSettingsVersion
        Dim loFile As New Filing
        Return loFile.CloneObject(Me)
    End Function
End Class
''' <summary>
''' Collection type of AppSettingsVersion
''' </summary>
<Serializable()> _
Public Class AppSettingsVersionCollection(Of T)
    Inherits List(Of AppSettingsVersion)
    ''' <summary>
    ''' Returns a copy of the Versions for an application
    ''' </summary>
    Public Function Clone() As AppSettingsVersionCollection(Of AppSettingsVersion)
        Dim loFile As New Filing
        Return loFile.CloneObject(Me)
    End Function
    ''' <summary>
    ''' Adds a version for an application
    ''' </summary>
    ''' <param name="tcApplication">Application code</param>
    Public Overloads Function Add(ByVal tcApplication As String) As Integer
        Dim lnIndex As Integer = -1
        Try
            ' The new index is the current count, so it equals the list position only while no
            ' entry has been removed.
            lnIndex = Count()
            Dim loObject As New AppSettingsVersion(tcApplication, lnIndex)
            MyBase.Add(loObject)
        Catch ex As Exception
            ' -1 tells the caller nothing was added.
            lnIndex = -1
        End Try
        Return lnIndex
    End Function
    ''' <summary>
    ''' Returns the AppSettingsVersion with version tcVersion 
    ''' </summary>
    ''' <param name="tcVersion">Version String to Search in the form Version.Change.Correction (e.g. 2.3.1)</param>
    Default Public Overloads ReadOnly Property Item(ByVal tcVersion As String) As AppSettingsVersion
        Get
            ' Exact string match on the Version text; the first match wins and Nothing is
            ' returned when none matches.
            Dim loObject As AppSettingsVersion = Nothing
            For Each loVersion As AppSettingsVersion In Me
                If tcVersion = loVersion.Version Then
                    loObject = loVersion
                    Exit For
                End If
            Next
            Return loObject
        End Get
    End Property
End Class
