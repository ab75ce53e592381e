Imports System.Threading

''' <summary>
''' Loads a page in a WebBrowser that lives on its own STA thread with a message loop, so worker
''' threads can use it. A page that does not load in time gives Nothing.
''' </summary>
Public Class Webpage
    Implements IDisposable

    Public Event ScreenshotLoaded(ByVal toImage As Bitmap, ByVal tcSource As String)

    Private moBrowser As WebBrowser
    Private mcLink As String
    Private mnTimeout As Integer
    ''' <summary>
    ''' Load resets this before each navigation, and the handler sets it only when ReadyState is
    ''' Complete, so an early DocumentCompleted does not release the wait.
    ''' </summary>
    Private ReadOnly moLoaded As New ManualResetEvent(False)

    Public Sub New(ByVal tcLink As String, ByVal tnTimeout As Integer)
        mcLink = tcLink
        mnTimeout = tnTimeout
        Dim loCreated As New ManualResetEvent(False)
        ' The control and its handle are made on this thread, so every later Invoke runs here;
        ' Application.Run keeps messages pumping until Dispose.
        Dim loThread As New Thread(Sub()
                                       moBrowser = New WebBrowser With {.ScriptErrorsSuppressed = True}
                                       moBrowser.CreateControl()
                                       AddHandler moBrowser.DocumentCompleted, Sub() If moBrowser.ReadyState = WebBrowserReadyState.Complete Then moLoaded.Set()
                                       loCreated.Set()
                                       Application.Run()
                                   End Sub)
        ' WebBrowser needs an STA thread; as a background thread it does not keep the process
        ' alive.
        loThread.SetApartmentState(ApartmentState.STA)
        loThread.IsBackground = True
        loThread.Start()
        ' Blocks until moBrowser exists, so no method invokes on Nothing.
        loCreated.WaitOne()
    End Sub

    Private Function Load(ByVal tcLink As String, ByVal tnTimeout As Integer) As Boolean
        moLoaded.Reset()
        moBrowser.Invoke(Sub() moBrowser.Navigate(tcLink))
        ' tnTimeout is in milliseconds; False means the page did not complete in time.
        Return moLoaded.WaitOne(tnTimeout)
    End Function

    Private Function Html() As String
        ' This is the live document's outer HTML after scripts ran, not the bytes the server sent.
        Return moBrowser.Invoke(Function() moBrowser.Document.GetElementsByTagName("html")(0).OuterHtml)
    End Function

    Public Function GetSource(ByVal tcLink As String, ByVal tnTimeout As Integer) As String
        If Not Load(tcLink, tnTimeout) Then Return Nothing
        Return Html()
    End Function

    ''' <summary>The page's HTML after invoking tcMember on the element tcElementId.</summary>
    Public Function GetSource(ByVal tcLink As String, ByVal tnTimeout As Integer, ByVal tcElementId As String, ByVal tcMember As String) As String
        If Not Load(tcLink, tnTimeout) Then Return Nothing
        ' With no element of that id nothing is invoked; the HTML is read at once, with no wait
        ' for any load the member starts.
        moBrowser.Invoke(Sub() moBrowser.Document.GetElementById(tcElementId)?.InvokeMember(tcMember))
        Return Html()
    End Function

    ''' <summary>Raises ScreenshotLoaded with the page drawn at that size, or Nothing.</summary>
    Public Sub GetScreenshotAsync(ByVal toSize As Size)
        ' The event is raised on this pool thread, so handlers that touch forms must marshal to
        ' the UI thread.
        ThreadPool.QueueUserWorkItem(
            Sub()
                Dim loShot As Bitmap = Nothing
                If Load(mcLink, mnTimeout) Then
                    loShot = moBrowser.Invoke(
                        Function()
                            ' Drawn at the control's current size, then scaled to toSize.
                            Using loPage As New Bitmap(moBrowser.Width, moBrowser.Height)
                                moBrowser.DrawToBitmap(loPage, New Rectangle(Point.Empty, loPage.Size))
                                Return New Bitmap(loPage, toSize)
                            End Using
                        End Function)
                End If
                RaiseEvent ScreenshotLoaded(loShot, mcLink)
            End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Once moBrowser is Nothing, repeat calls return here.
        If moBrowser Is Nothing Then Exit Sub
        moBrowser.BeginInvoke(Sub()
                                  moBrowser.Dispose()
                                  ' Ends the constructor's message loop so the browser thread
                                  ' finishes.
                                  Application.ExitThread()
                              End Sub)
        moBrowser = Nothing
    End Sub
End Class
