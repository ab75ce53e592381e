' Holds one grabbed image: its image address, a thumbnail address and a display name with HTML
' entities decoded.
Imports Obmeto.CommonLib
Imports System.Web


''' <summary>
''' Lets the serializers of .NET write instances, private fields included.
''' </summary>
<Serializable()> _
Public Class FrameLink

#Region "Declarations"

    Private mcImageLink As String
    Private mcThumbLink As String
    Private mcName As String

#End Region

#Region "Properties"

    ''' <summary>
    ''' Fixed at construction; only the thumbnail and the name can change later.
    ''' </summary>
    Public ReadOnly Property ImageLink As String
        Get
            Return mcImageLink
        End Get
    End Property

    Public Property ThumbLink As String
        Get
            Return mcThumbLink
        End Get
        Set(value As String)
            mcThumbLink = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return mcName
        End Get
        Set(value As String)
            ' Every assignment, constructors included, decodes entities before handing the text to
            ' SharedClass.NormalizeFullFileName.
            mcName = SharedClass.NormalizeFullFileName(ReplaceSpecialChars(value))
        End Set
    End Property

#End Region

#Region "Methods"

    Public Sub New(tcImageLink As String)
        mcImageLink = tcImageLink
        ' With a single address, the image serves as its own thumbnail.
        mcThumbLink = tcImageLink
        ' Goes through the Name setter, so Nothing reaches the normalizer unchanged.
        Name = Nothing
    End Sub

    Public Sub New(tcImageLink As String, tcThumbLink As String)
        mcImageLink = tcImageLink
        mcThumbLink = tcThumbLink
        Name = Nothing
    End Sub

    Public Sub New(tcImageLink As String, tcThumbLink As String, tcName As String)
        mcImageLink = tcImageLink
        mcThumbLink = tcThumbLink
        Name = tcName
    End Sub

#End Region

    Private Function ReplaceSpecialChars(tcString As String) As String
        Dim lcResult As String
        lcResult = tcString

        ' VB compares Nothing and an empty string as equal, so both skip decoding and come back as
        ' given.
        If lcResult <> Nothing Then
            lcResult = lcResult.Replace("&gt;", ">")
            lcResult = lcResult.Replace("&lt;", "<")
            lcResult = lcResult.Replace("&quot;", """")
            lcResult = lcResult.Replace("&apos;", "'")
            ' &amp; is replaced last so each entity is decoded once: "&amp;lt;" becomes
            ' "&lt;", not "<".
            lcResult = lcResult.Replace("&amp;", "&")
        End If

        Return lcResult
    End Function

End Class
