' Loads a page in a WebBrowser control on its own STA thread and returns the HTML stored by
' DocumentCompleted, or Nothing if the timeout passes first. The link, timeout and result pass
' through shared fields while GetSource blocks on Join, so calls must not overlap.
Imports System.Threading
Imports System.Windows.Forms

Public Class Megapix
    Private Shared lcLink As String = Nothing
    Private Shared lcSource As String = Nothing
    ''' <summary>
    ''' Holds 20000 until the first call; each GetSource call overwrites it.
    ''' </summary>
    Private Shared lnTimeOut As Long = 20000

    Public Shared Function GetSource(ByVal tcLink As String, ByVal tnTimeOut As Long) As String
        lcLink = tcLink
        lnTimeOut = tnTimeOut
        lcSource = Nothing
        Dim myThread As New Thread(AddressOf LoadWeb)

        ' The WebBrowser control must run on a single-threaded apartment thread, and LoadWeb pumps
        ' that thread's messages with DoEvents.
        myThread.SetApartmentState(ApartmentState.STA)
        myThread.Start()
        myThread.Join()

        Return lcSource

    End Function

    Private Shared Sub LoadWeb()
        Dim myBrowser As New WebBrowser()
        Dim mySw As New Stopwatch()

        myBrowser.Navigate(lcLink)
        AddHandler myBrowser.DocumentCompleted, AddressOf WebBrowser_DocumentCompleted
        mySw.Start()

        ' Without DoEvents the message loop never runs and ReadyState never reaches Complete.
        ' lnTimeOut is compared in milliseconds; past it, the source stays Nothing.
        While myBrowser.ReadyState <> WebBrowserReadyState.Complete
            Application.DoEvents()

            If mySw.ElapsedMilliseconds > lnTimeOut Then
                Exit While
            End If
        End While

        myBrowser.Dispose()
    End Sub

    Private Shared Sub WebBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        Dim myBrowser As WebBrowser = DirectCast(sender, WebBrowser)

        ' The sender is the browser that raised the event, and its HTML becomes the value
        ' GetSource returns.
        lcSource = myBrowser.DocumentText

    End Sub
End Class
