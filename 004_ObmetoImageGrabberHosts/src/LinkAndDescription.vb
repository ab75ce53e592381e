''' <summary>
''' Holds a link, a description and an optional thumbnail address, all set only through the
''' constructors and read-only afterwards.
''' </summary>
Public Class LinkAndDescription
    Private mcLink As String
    Private mcMiniature As String
    Private mcDescription As String

    Public ReadOnly Property Link() As String
        Get
            Return mcLink
        End Get
    End Property

    Public ReadOnly Property Miniature() As String
        Get
            ' A missing thumbnail falls back to the full link. Because = Nothing on a String is
            ' also true for an empty string, an empty miniature falls back too.
            If mcMiniature = Nothing Then
                Return mcLink
            Else
                Return mcMiniature
            End If
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return mcDescription
        End Get
    End Property


    ''' <summary>
    ''' This overload leaves the miniature unset, so Miniature returns the link.
    ''' </summary>
    Public Sub New(ByVal tcLink As String, ByVal tcDescription As String)
        MyBase.New()
        mcLink = tcLink
        mcDescription = tcDescription
    End Sub

    Public Sub New(ByVal tcLink As String, ByVal tcDescription As String, ByVal tcMiniature As String)
        MyBase.New()
        mcLink = tcLink
        mcDescription = tcDescription
        mcMiniature = tcMiniature
    End Sub



End Class
