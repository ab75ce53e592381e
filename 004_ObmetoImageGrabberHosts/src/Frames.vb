''' <summary>
''' Picks the gallery handler whose marker appears in a frame line; only the imgur handler
''' exists here.
''' </summary>
Public Class Frames
    Implements IDisposable

#Region "Declarations"

    Private lnTimeout As Integer
    Private loImgur As Frame_Imgur
    Private moLinks As New List(Of FrameLink)

#End Region

#Region "Properties"

    Public ReadOnly Property Links As List(Of FrameLink)
        Get
            Return moLinks
        End Get
    End Property

#End Region

#Region "Methods"

    Public Sub New(tnTimeout As Object)
        ' Any value CInt accepts; a non-numeric one throws InvalidCastException.
        lnTimeout = CInt(tnTimeout)
        loImgur = New Frame_Imgur(lnTimeout)
    End Sub

    Public Function Check(tcFrameLine As String) As Boolean
        ' After a match moLinks is the handler's own list, so this Clear also empties a Links
        ' list returned by an earlier Check.
        moLinks.Clear()

        If tcFrameLine.ToLower.Contains(loImgur.Class) Then
            loImgur.LoadLinks(tcFrameLine)
            moLinks = loImgur.Links
        End If

        ' True only when the frame was recognised and yielded at least one link.
        Return moLinks.Count > 0
    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                loImgur = Nothing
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
