' Abstract base for handlers that recognise an embedded album frame by a marker text. Each handler
' downloads the frame's page with a fixed timeout and collects the images it lists as FrameLink
' entries. A subclass passes the marker and timeout to the constructor. Its LoadLinks override
' records the frame address through SetFrameLink, fetches that page with GetSource and fills
' Links.
Imports System.IO
Imports System.Net

Friend MustInherit Class BaseFrame

#Region "Declarations"

    ''' <summary>
    ''' Request timeout in milliseconds, applied to every GetSource call.
    ''' </summary>
    Private lnTimeout As Integer
    ''' <summary>
    ''' Frames.Check tests a lower-cased line for this marker, so it must be lower case to match.
    ''' </summary>
    Private mcClass As String
    Private mcFrameLink As String
    Private moLinks As List(Of FrameLink)

#End Region

#Region "Properties"

    Public ReadOnly Property [Class]() As String
        Get
            Return mcClass
        End Get
    End Property

    Public ReadOnly Property FrameLink() As String
        Get
            Return mcFrameLink
        End Get
    End Property

    Public ReadOnly Property Links As List(Of FrameLink)
        Get
            Return moLinks
        End Get
    End Property

#End Region

#Region "Methods"

    Public Sub New(tcClass As String, tnTimeout As Integer)
        mcClass = tcClass
        lnTimeout = tnTimeout
        moLinks = New List(Of FrameLink)
    End Sub

    Public Overrides Function ToString() As String
        Return [Class]
    End Function

    Friend Function GetSource(tcLink As String) As String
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

    Friend Sub SetFrameLink(tcLink As String)
        mcFrameLink = tcLink
    End Sub

#End Region

#Region "MustOverride"

    ''' <summary>
    ''' Must refill Links for the given line, because Frames.Check reads Links right after calling
    ''' it.
    ''' </summary>
    Public MustOverride Sub LoadLinks(tcFrameLine As String)

#End Region


End Class
