' Builds a serializable snapshot of a Job for saving. The constructor copies its scalar settings
' and clones its ignore list and web image with Filing.CloneObject. It keeps one FrameLink per
' photo instead of the photos, and it always sets DoExploratory to False. The read-only values are
' set only by that constructor, while the rest stay editable through properties.
Imports System.Collections.Generic
Imports Obmeto.ImageGrabber.Hosts
Imports System.Linq
<Serializable()> _
Public Class TempJob

    Private mcError As String
    Private mbThumbsLoaded As Boolean

    Private mcKey As String
    Private mcStatusDescription As String
    ''' <summary>
    ''' The list is created here, so FrameLinks is never Nothing and the constructor can append to
    ''' it directly.
    ''' </summary>
    Private moFrameLinks As New List(Of FrameLink)
    Private mcMainPage As String
    Private mcName As String
    Private mcDestination As String
    Private mcTag As String
    Private mbAutoTag As Boolean
    ''' <summary>
    ''' This empty list is kept when the job's ignore list is Nothing. Otherwise the constructor
    ''' replaces it with a clone.
    ''' </summary>
    Private moIgnoreList As New List(Of IgnoreItem)
    Private mbRename As Boolean
    Private mcNewName As String
    'next one must al.ways be false as jobs loaded from file
    'will be automatically resumed an can't re-execute
    'an exploratory job.
    Private mlDoExploratory As Boolean

    Private moWebIcon As Image

    Public ReadOnly Property [Error]() As String
        Get
            Return mcError
        End Get
    End Property

    Public ReadOnly Property ThumbsLoaded() As Boolean
        Get
            Return mbThumbsLoaded
        End Get
    End Property

    Public ReadOnly Property Key() As String
        Get
            Return mcKey
        End Get
    End Property

    Public Property StatusDescription() As String
        Get
            Return mcStatusDescription
        End Get
        Set(ByVal Value As String)
            mcStatusDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' The property is read-only, but it returns the live list, so callers can still change its
    ''' contents.
    ''' </summary>
    Public ReadOnly Property FrameLinks() As List(Of FrameLink)
        Get
            Return moFrameLinks
        End Get
    End Property

    Public Property MainPage() As String
        Get
            Return mcMainPage
        End Get
        Set(ByVal Value As String)
            mcMainPage = Value
        End Set
    End Property

    Public Property JobName() As String
        Get
            Return mcName
        End Get
        Set(ByVal Value As String)
            ' In VB, Nothing compares equal to an empty string, so assigning Nothing or "" keeps
            ' the current name.
            If Value <> Nothing Then
                mcName = Value
            End If
        End Set
    End Property

    Public Property Destination() As String
        Get
            Return mcDestination
        End Get
        Set(ByVal Value As String)
            mcDestination = Value
        End Set
    End Property

    Public Property Tag() As String
        Get
            Return mcTag
        End Get
        Set(ByVal Value As String)
            mcTag = Value
        End Set
    End Property

    Public Property AutoTag() As Boolean
        Get
            Return mbAutoTag
        End Get
        Set(ByVal Value As Boolean)
            mbAutoTag = Value
        End Set
    End Property

    Public ReadOnly Property IgnoreList() As List(Of IgnoreItem)
        Get
            Return moIgnoreList
        End Get
    End Property

    Public Property Rename() As Boolean
        Get
            Return mbRename
        End Get
        Set(ByVal Value As Boolean)
            mbRename = Value
        End Set
    End Property

    Public Property NewName() As String
        Get
            Return mcNewName
        End Get
        Set(ByVal Value As String)
            mcNewName = Value
        End Set
    End Property

    Public Property DoExploratory() As Boolean
        Get
            Return mlDoExploratory
        End Get
        Set(ByVal Value As Boolean)
            mlDoExploratory = Value
        End Set
    End Property

    Public ReadOnly Property WebImage() As Image
        Get
            Return moWebIcon
        End Get
    End Property

    Public Sub New(ByVal toJob As Job)
        Dim loFile As Obmeto.CommonLib.Filing = New Obmeto.CommonLib.Filing()
        With toJob
            mcError = .Error
            mbThumbsLoaded = .ThumbsLoaded
            mcKey = .Key
            mcStatusDescription = .StatusDescription
            mcMainPage = .MainPage
            mcName = .JobName
            mcDestination = .Destination
            mcTag = .Tag
            mbAutoTag = .AutoTag
            ' A clone is made so later edits to the job's list do not reach the snapshot.
            If Not .IgnoreList Is Nothing Then
                moIgnoreList = loFile.CloneObject(.IgnoreList)
            End If

            mbRename = .Rename
            mcNewName = .NewName
            ' This is set regardless of the job's value.
            mlDoExploratory = False
            If Not (.WebImage Is Nothing) Then
                moWebIcon = loFile.CloneObject(.WebImage)
            End If
            ' Frame links follow PhotoList order, one per photo.
            moFrameLinks.AddRange(
                (From I In .PhotoList Select I.FLink).ToList())
        End With
    End Sub

End Class
