' Serializable record pairing a link with a rule, plus an integrated flag and source and miniature
' text. The constructor gives each instance a fresh key, and serialization carries that key along
' with the other private fields.
Imports System

<Serializable()> _
Public Class IgnoreItem

    Private mcLink As String
    Private mcRule As String
    Private mbIntegrated As Boolean
    ''' <summary>
    ''' Assigned only in the constructor and exposed read-only, so the key stays fixed even when
    ''' Link or Rule change.
    ''' </summary>
    Private mcKey As String

    Public Property Link() As String
        Get
            Return mcLink
        End Get
        Set(ByVal value As String)
            mcLink = value
        End Set
    End Property

    Public Property Rule() As String
        Get
            Return mcRule
        End Get
        Set(ByVal value As String)
            mcRule = value
        End Set
    End Property

    Public Property Integrated() As Boolean
        Get
            Return mbIntegrated
        End Get
        Set(ByVal value As Boolean)
            mbIntegrated = value
        End Set
    End Property

    Public ReadOnly Property Key() As String
        Get
            Return mcKey
        End Get
    End Property

    ''' <summary>
    ''' The constructor never sets this, so it stays Nothing until assigned, as does mcMiniature.
    ''' </summary>
    Private mcSource As String

    Public Property Source() As String
        Get
            Return mcSource
        End Get
        Set(ByVal value As String)
            mcSource = value
        End Set
    End Property
    ' Property to store the miniature
    Private mcMiniature As String

    Public Property Miniature() As String
        Get
            Return mcMiniature
        End Get
        Set(ByVal value As String)
            mcMiniature = value
        End Set
    End Property

    Public Sub New(ByVal tcLink As String, ByVal tcRule As String)
        mcLink = tcLink
        mcRule = tcRule
        mbIntegrated = False
        ' A new GUID string on every construction, so two items with identical link and rule still
        ' get different keys.
        mcKey = Guid.NewGuid().ToString()
    End Sub

End Class
