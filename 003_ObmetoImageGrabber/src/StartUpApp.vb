' Starts the application as a single instance and runs its main form. If another process with the
' same name is running, it restores and brings to the front the window whose handle was saved in
' WinHandleFile, then returns. Otherwise it installs handlers for unhandled exceptions, creates
' frmMain2 and runs its message loop. After the loop it hides the tray icon and kills its own
' process.
Imports System.Threading
Imports System.Globalization
Imports Obmeto.CommonLib
Public Class StartUpApp


#Region " DLL Declarations"

    Private Declare Function SetForegroundWindow Lib "user32" _
        (ByVal hwnd As IntPtr) As Long

    Private Declare Function ShowWindow Lib "user32" _
        (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) _
        As Integer

#End Region

#Region " WinState Enum"

    ''' <summary>
    ''' These values are the Win32 ShowWindow command codes, and only Restore is used here.
    ''' </summary>
    Enum WState
        Hide = 0
        Minimized = 6
        Maximized = 3
        Restore = 9
        Show = 5
        Normal = 1
    End Enum

#End Region

    <STAThread()> _
    Public Shared Sub Main(ByVal tcArgs As String())

        ' The culture is fixed to en-US for formatting and UI, whatever the OS locale.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")
        'check if an instace is running
        Dim loProcess As Process = checkInstance()

        If Not (loProcess Is Nothing) Then

            'if this is a instance started by double click
            'then load won't be null
            Dim loWin As WinHandleFile = WinHandleFile.Load()
            ' The window is restored only when a saved handle can be loaded.
            If Not loWin Is Nothing Then
                ShowWindow(loWin.WHandle, WState.Restore)
                SetForegroundWindow(loWin.WHandle)
            End If

        Else

            Application.EnableVisualStyles()
            AddHandler Application.ThreadException, AddressOf UIThreadException
            ' CatchException sends UI-thread exceptions to UIThreadException instead of ending the
            ' app. Other threads reach UnhandledException.
            Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledException

            Dim frm As frmMain2

            If tcArgs.Length > 0 Then
                Select Case tcArgs(0).ToUpper
                    Case "-HIDE"
                        ' "-HIDE" requires a second argument, which is used as the working
                        ' directory with its first character removed, so "/C:\Jobs" becomes
                        ' "C:\Jobs".
                        IO.Directory.SetCurrentDirectory(Right(tcArgs(1), tcArgs(1).Length - 1))
                        frm = New frmMain2()
                        frm.LoadVisible = False
                        frm.WindowState = FormWindowState.Minimized

                    Case Else
                        frm = New frmMain2()

                End Select
            Else
                frm = New frmMain2()
            End If

            Application.Run(frm)

            'cleaning the notifyicon
            frm.NFCB.Visible = False
            ' The process is killed after the form closes, which also ends any threads still
            ' running.
            KillMe()
        End If

    End Sub

    Private Shared Sub UIThreadException(ByVal sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)
        ' End stops the application at once when the user answers OK. Any other answer lets it
        ' continue.
        If SharedClass.ObmetoMsgBox(t.Exception) = Windows.Forms.DialogResult.OK Then
            End
        End If
    End Sub

    Private Shared Sub UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Try
            ' If the exception object is not an Exception, DirectCast throws, and that error is
            ' shown instead.
            Dim ex As Exception = DirectCast(e.ExceptionObject, Exception)

            If SharedClass.ObmetoMsgBox(ex) = Windows.Forms.DialogResult.OK Then
                End
            End If

        Catch ex As Exception
            If SharedClass.ObmetoMsgBox(ex) = Windows.Forms.DialogResult.OK Then
                End
            End If
        End Try
    End Sub

    'returns null if this is the only instance of app 
    Private Shared Function checkInstance() As Process
        ' Processes are matched by name only, so any other process with the same name counts as a
        ' running instance. The first one found is returned.
        Dim currentProcess As Process = Process.GetCurrentProcess()
        Dim allProcesses() As Process = Process.GetProcessesByName(currentProcess.ProcessName)
        For Each process As Process In allProcesses
            If process.Id <> currentProcess.Id Then
                Return process
            End If
        Next
        Return Nothing
    End Function

    Private Shared Sub KillMe()
        Dim currentProcess As Process = Process.GetCurrentProcess()
        currentProcess.Kill()
    End Sub

End Class
