Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A server on 127.0.0.1 that answers each connection with Serve, one thread a client.</summary>
Public MustInherit Class TestServer
    Implements IDisposable

    Protected ReadOnly moListener As TcpListener

    Protected Sub New(ByVal tnPort As Integer)
        moListener = New TcpListener(IPAddress.Loopback, tnPort)
        moListener.Start()
        moListener.BeginAcceptTcpClient(AddressOf Accepted, Nothing)
    End Sub

    Protected MustOverride Sub Serve(ByVal toStream As NetworkStream)

    Private Sub Accepted(ByVal toResult As IAsyncResult)
        Dim loClient As TcpClient
        Try
            loClient = moListener.EndAcceptTcpClient(toResult)
            moListener.BeginAcceptTcpClient(AddressOf Accepted, Nothing)
        Catch ex As ObjectDisposedException
            Exit Sub
        End Try
        Using loStream = loClient.GetStream
            Serve(loStream)
        End Using
        loClient.Close()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        moListener.Stop()
    End Sub
End Class

''' <summary>
''' A small web server on 127.0.0.1 for the tests. It answers plain requests and proxy-style ones
''' ("GET http://host/path"), so a page of a real host name is served here through
''' WebRequest.DefaultWebProxy.
''' </summary>
Public Class TestWebServer
    Inherits TestServer

    Public ReadOnly Pages As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)

    Public Sub New()
        MyBase.New(0)
    End Sub

    Public ReadOnly Property Root As String
        Get
            Return "http://127.0.0.1:" & CType(moListener.LocalEndpoint, IPEndPoint).Port & "/"
        End Get
    End Property

    ''' <summary>Makes every request of this process go through this server.</summary>
    Public Sub UseAsProxy()
        WebRequest.DefaultWebProxy = New WebProxy(Root)
    End Sub

    Public Sub Add(ByVal tcPath As String, ByVal tcText As String)
        Pages(tcPath) = Text.Encoding.UTF8.GetBytes(tcText)
    End Sub

    Protected Overrides Sub Serve(ByVal toStream As NetworkStream)
        Using loReader As New StreamReader(toStream, Text.Encoding.ASCII, False, 1, True)
            Dim lcTarget As String = loReader.ReadLine().Split(" "c)(1)
            Do While loReader.ReadLine() <> ""
            Loop
            If lcTarget.StartsWith("http://") Then lcTarget = lcTarget.Substring(lcTarget.IndexOf("/"c, 7))
            Dim laBody As Byte() = Nothing
            Dim lcHead As String = If(Pages.TryGetValue(lcTarget, laBody), "200 OK", "404 Not Found")
            If laBody Is Nothing Then laBody = New Byte() {}
            Dim laHead As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & lcHead & vbCrLf & "Content-Length: " & laBody.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
            toStream.Write(laHead, 0, laHead.Length)
            toStream.Write(laBody, 0, laBody.Length)
        End Using
    End Sub

    Public Overrides Sub Dispose()
        WebRequest.DefaultWebProxy = Nothing
        MyBase.Dispose()
    End Sub
End Class

''' <summary>A mail sink on 127.0.0.1:2525, where the programs' .config files send mail.</summary>
Public Class TestMailSink
    Inherits TestServer

    Public ReadOnly Messages As New List(Of String)

    Public Sub New()
        MyBase.New(2525)
    End Sub

    Protected Overrides Sub Serve(ByVal toStream As NetworkStream)
        Using loReader As New StreamReader(toStream), loWriter As New StreamWriter(toStream) With {.AutoFlush = True, .NewLine = vbCrLf}
            loWriter.WriteLine("220 sink")
            Do
                Dim lcLine As String = loReader.ReadLine()
                If lcLine Is Nothing OrElse lcLine.StartsWith("QUIT", StringComparison.OrdinalIgnoreCase) Then Exit Do
                If lcLine.StartsWith("DATA", StringComparison.OrdinalIgnoreCase) Then
                    loWriter.WriteLine("354 go on")
                    Dim loMessage As New Text.StringBuilder
                    Do
                        lcLine = loReader.ReadLine()
                        If lcLine = "." Then Exit Do
                        loMessage.AppendLine(lcLine)
                    Loop
                    SyncLock Messages
                        Messages.Add(loMessage.ToString)
                    End SyncLock
                End If
                loWriter.WriteLine("250 ok")
            Loop
            loWriter.WriteLine("221 bye")
        End Using
    End Sub
End Class

''' <summary>
''' Answers the dialogs that the code under test shows on this thread, so no test waits on a
''' person: each message box's text is kept and the box closed with Answer; any other modal dialog
''' goes to OnDialog, once.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    Public OnDialog As Action(Of Form)
    Public Echo As Boolean
    Private ReadOnly moAnswered As New HashSet(Of Form)
    Private WithEvents moTimer As New Windows.Forms.Timer With {.Interval = 100}

    Public Sub New()
        moTimer.Start()
    End Sub

    Private Sub moTimer_Tick(sender As Object, e As EventArgs) Handles moTimer.Tick
        For Each loForm As Form In Application.OpenForms.Cast(Of Form).ToList
            If loForm.GetType.Name = "MessageBoxForm" Then
                Texts.Add(loForm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(loForm))
                If Echo Then Console.WriteLine(Texts.Last)
                loForm.DialogResult = Answer
            ElseIf loForm.Modal AndAlso loForm.Visible AndAlso OnDialog IsNot Nothing AndAlso moAnswered.Add(loForm) Then
                ' Posted, so that the timer keeps ticking while the answer opens message boxes.
                loForm.BeginInvoke(OnDialog, loForm)
            End If
        Next
    End Sub

    Public Shared Function Find(ByVal toForm As Form, ByVal tcName As String) As Control
        Return toForm.Controls.Find(tcName, True).Single
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        moTimer.Dispose()
    End Sub
End Class

Public Module Wait
    ''' <summary>Pumps this thread's messages until tfDone is true or the time runs out.</summary>
    Public Function Until(ByVal tfDone As Func(Of Boolean), Optional ByVal tnSeconds As Integer = 20) As Boolean
        Dim ldEnd As Date = Now.AddSeconds(tnSeconds)
        Do Until tfDone()
            If Now > ldEnd Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function

    Public Function NewLanguage(ParamArray taTexts As String()) As Language
        Dim loLanguage As New Language(0, "English")
        For lnIndex As Integer = 0 To taTexts.Length - 1 Step 2
            loLanguage.Strings.Add(taTexts(lnIndex), taTexts(lnIndex + 1))
        Next
        Return loLanguage
    End Function
End Module

''' <summary>
''' The main window as StartUpApp builds it, in a folder of its own with the settings model the
''' build makes. It is not shown, so Load and its licence check do not run.
''' </summary>
Public Class MainWindow
    Implements IDisposable

    Public ReadOnly Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, "obmeto-" & Guid.NewGuid.ToString("N"))).FullName
    Public ReadOnly Form As Obmeto.ImageGrabber.frmMain2
    ''' <summary>Exceptions that reached the UI thread's handler, as StartUpApp's would.</summary>
    Public ReadOnly Errors As New List(Of Exception)

    Public Sub New()
        AddHandler Application.ThreadException, AddressOf UIThreadException
        IO.Directory.SetCurrentDirectory(Folder)
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SettingsModel.msf"), IO.Path.Combine(Folder, "SettingsModel.msf"))
        ' The update check is marked as done, so building Main starts no updater.
        Dim loProperties As New Obmeto.ImageGrabber.CurrentAppSettings With {.LastUpdateCheck = Now, .DefaultDestinationFolder = Folder}
        loProperties.Save()
        Form = New Obmeto.ImageGrabber.frmMain2
    End Sub

    Public ReadOnly Property Main As Obmeto.ImageGrabber.Main
        Get
            Return Member("loMain")
        End Get
    End Property

    Public ReadOnly Property Jobs As Obmeto.ImageGrabber.JobList(Of Obmeto.ImageGrabber.Job)
        Get
            Return Main.Jobs
        End Get
    End Property

    ''' <summary>A private member of the window, read or called.</summary>
    Public Function Member(ByVal tcName As String, ParamArray taArgs As Object()) As Object
        Return GetType(Obmeto.ImageGrabber.frmMain2).InvokeMember(tcName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.GetProperty Or Reflection.BindingFlags.GetField Or Reflection.BindingFlags.InvokeMethod, Nothing, Form, taArgs)
    End Function

    Private Sub UIThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Errors.Add(e.Exception)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.ThreadException, AddressOf UIThreadException
        Form.NFCB.Visible = False
        Jobs.Clear()
        Form.Dispose()
    End Sub
End Class
