' Drives the main window's lifecycle and keyboard shortcuts. Load restores the saved geometry and
' applies language and clipboard-monitor settings; closing either hides to the tray, asks before
' leaving active jobs, or saves the geometry. Form-level state links the handlers: llClose decides
' whether a user close hides or really exits, ldLastAction is refreshed on user actions, and
' lcPictureShow is appended to the title in Load. FormatStat keeps a date or machine marker in
' step between a LocalMachine registry value and a hidden file under ApplicationData. It returns
' True on the accepted branches and False, after reporting through SendEmail, on the others.
Imports Obmeto.CommonLib
Imports Obmeto.CommonLib.SharedClass
Imports System.IO
Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stamps the time of the latest user action; RunCBMonitor and chkNames_CheckedChanged call
    ''' this first.
    ''' </summary>
    Private Sub UpdateLstAction()
        ldLastAction = Now()
    End Sub

    Private Sub frmMain2_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' loHandle always holds the process main window handle as of the most recent activation.
        loHandle.WHandle = Process.GetCurrentProcess.MainWindowHandle
    End Sub

    Private Sub frmMain2_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Each top-level *.mtmp file in the user temp folder gets loHandle.Kill and then a delete.
        ' A failure in either call is swallowed, skipping only that file, so the loop always
        ' reaches the rest.
        For Each lcFile In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.SpecialDirectories.Temp, FileIO.SearchOption.SearchTopLevelOnly, "*.mtmp")
            Try
                loHandle.Kill()
                My.Computer.FileSystem.DeleteFile(lcFile)
            Catch ex As Exception

            End Try

        Next
    End Sub

    Private Sub frmMain2_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim llCanClose As Boolean

        ' Tray mode: a user close while NFCB is visible and llClose is False is cancelled and the
        ' form is minimized and hidden. StatsUpdate sets llClose to True to get past this.
        If e.CloseReason = CloseReason.UserClosing And NFCB.Visible = True And llClose = False Then
            e.Cancel = True
            Me.WindowState = FormWindowState.Minimized
            Me.Visible = False
        Else
            ' Only user closes ask about jobs; other close reasons, such as a Windows shutdown, go
            ' straight to saving the geometry.
            If e.CloseReason = CloseReason.UserClosing Then
                llCanClose = False

                If loMain.Jobs.GetDownloading().Count > 0 Then
                    If ObmetoMsgBox(String.Format(GetStringValue("some_down_cl"), vbCrLf), MessageBoxType.YesNo, GetStringValue("close")) = Windows.Forms.DialogResult.No Then
                        e.Cancel = True
                        Return
                    Else
                        ' Once the user has agreed to close with downloads running, llCanClose
                        ' skips the loading-jobs question, so at most one prompt appears.
                        llCanClose = True
                    End If
                End If

                If loMain.Jobs.GetLoadingJobs().Count > 0 And llCanClose = False Then
                    If ObmetoMsgBox(String.Format(GetStringValue("some_load_cl"), vbCrLf), MessageBoxType.YesNo, GetStringValue("close")) = Windows.Forms.DialogResult.No Then
                        e.Cancel = True
                        Return
                    End If
                End If
            End If

            ' Geometry is saved only when Maximized or Normal. A minimized window saves nothing,
            ' so the previous Size and Location stay for the next Load.
            If Me.WindowState = FormWindowState.Maximized Then
                loMain.Properties.Maximized = True
                loMain.Properties.Save()
            ElseIf Me.WindowState = FormWindowState.Normal Then
                loMain.Properties.Maximized = False
                loMain.Properties.Size = Me.Size
                loMain.Properties.Location = Me.Location
                loMain.Properties.Save()
            End If

        End If

    End Sub
    Private Sub frmMain2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control And e.KeyCode = Keys.V Then
            If txtLink.Focused = False And (My.Computer.Clipboard.GetText().ToLower().StartsWith("http://") Or My.Computer.Clipboard.GetText().ToLower().StartsWith("https://")) Then
                LinksFromCB()
                txtTitle.ShortcutsEnabled = True
            End If
        ElseIf e.Control And e.KeyCode = Keys.D Then
            Download()
        End If
    End Sub
    Private Sub frmMain2_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' ObmetoParentForm is set before any ObmetoMsgBox call in this method, the virtual-machine
        ' warning included.
        ObmetoParentForm = Me

        ' End stops the process at once, so FormClosing and FormClosed do not run on this path.
        If IsVirtual() Then
            ObmetoMsgBox(GetStringValue("warning_vm"), MessageBoxType.ErrorOK, loMain.Settings.LongName)
            End
        End If


        JoinPanels()

        If loMain.Properties.AllowIENavigation = False Then
            ' Removes whatever page sits at index 1, so the page order in tabMain decides which
            ' tab the AllowIENavigation setting hides.
            tabMain.TabPages.RemoveAt(1)
        End If


        txtTitle.AutoCompleteCustomSource.AddRange(loMain.Properties.GetHistoryList().ToArray)

        ' lcPictureShow carries the days-left text that FormatStat formats; whatever it holds at
        ' this point becomes the title suffix.
        Me.Text = loMain.Settings.LongName + " " + loMain.Settings.GetLatestVersion() + lcPictureShow

        ApplySettings()

        lblStatus1.Text = GetStringValue("ready")

        If loMain.Properties.Maximized = True Then
            Me.WindowState = FormWindowState.Maximized
        Else
            ' A saved Location of (0,0) counts as never saved, so a window closed exactly at the
            ' top-left corner opens at its default place and size.
            If loMain.Properties.Location.X <> 0 Or loMain.Properties.Location.Y <> 0 Then
                Me.Location = loMain.Properties.Location
                Me.Size = loMain.Properties.Size
            End If
        End If

        btnDownloadPics.Enabled = False
        Me.picShot.Image = Global.Obmeto.ImageGrabber.My.Resources.Resources.Top38
        SetCountersLabel()

        btnExit.Visible = True


        ' The form's initial visibility comes from LoadVisible rather than always showing.
        Me.Visible = LoadVisible

        LockAll(True)

    End Sub

    ''' <summary>
    ''' Applies what comes from the settings: texts in the selected language, the clipboard monitor
    ''' and the auto-download label. Load runs it, and so does the settings dialog's OK.
    ''' </summary>
    Private Sub ApplySettings()
        SetText(Me)

        SetText_ContextMenus(Me.ctxGrd)
        SetText_ContextMenus(Me.ctxTre)
        SetText_ContextMenus(Me.ctxTray)

        sbtnUpdate.Text = GetStringValue("chk_updt")

        sbtnCB.Enabled = loMain.Properties.MonitorClipboard

        If sbtnCB.Enabled Then
            sbtnCB.ToolTipText = GetStringValue("cb_enabled")
        Else
            sbtnCB.ToolTipText = GetStringValue("cb_disabled")
        End If

        ' CBInterval is in seconds, so 3 gives 3000 ms. It must be at least 1, because a Windows
        ' Forms Timer rejects an interval below 1 ms.
        timerCB.Interval = loMain.Properties.CBInterval * 1000

        ' RunCBMonitor(True) starts the timer only if monitoring is enabled and the timer is
        ' stopped. With monitoring disabled it hides the tray icon and stops the timer.
        RunCBMonitor(True)

        ' Any positive AutoDownload value enables the label; zero or a negative value disables it.
        If loMain.Properties.AutoDownload > 0 Then
            lblAutoDown.ToolTipText = GetStringValue("auto_down_on")
            lblAutoDown.Enabled = True
        Else
            lblAutoDown.ToolTipText = GetStringValue("auto_down_off")
            lblAutoDown.Enabled = False
        End If
    End Sub

    Private Sub StatsUpdate()


        ' The message box and frmStats2 here are shown with ObmetoParentForm cleared. Setting
        ' llClose afterwards makes the Close below get past the tray check, so it reaches the job
        ' prompts and the geometry save.
        ObmetoParentForm = Nothing

        ObmetoMsgBox(GetStringValue("teste_reg_err"), MessageBoxType.ErrorOK, loMain.Settings.LongName)
        Dim frmStats As New frmStats2()
        frmStats.StartPosition = FormStartPosition.CenterScreen
        frmStats.ShowDialog()
        llClose = True
        Me.Close()

    End Sub

    Private Sub JoinPanels()
        ' The worker starts only when idle, because RunWorkerAsync on a busy BackgroundWorker
        ' throws InvalidOperationException.
        If loBkwPanels.IsBusy <> True Then
            loBkwPanels.RunWorkerAsync()
        End If
    End Sub
    Private Function FormatStat() As Boolean


        Dim lcStat As String, lcHD As String, lcPKey As String, lcOut As String, lcStatFile As String, lcDateTime As Date
        Dim loData As TempJob2, loFile As Filing, lcRetDate As String, lcStatFileO As String, lcStatDate As Date
        Dim loCrypt As Crypt, loInfo As ComputerInfo, ldNow As Date
        Dim lcOutFull As String, lcOutFullO As String, loDataO As TempJob2, loFileO As Filing, lcFolder As String, ldBK As Date

        Try

            ' lcStat keeps the msg6 value only when the registry subkey is created now and no file
            ' exists, which selects the first-run branch below. An empty lcStat goes to the
            ' decrypt branch instead.
            lcStat = GetStringValue("msg6")
            ' The folder is the parent directory of the file path that msg5 builds under
            ' ApplicationData. It is created so the later SaveFile calls have a place to write.
            lcFolder = My.Computer.FileSystem.GetFileInfo(String.Format(GetStringValue("msg5"), System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))).Directory.ToString

            If My.Computer.FileSystem.DirectoryExists(lcFolder) = False Then
                My.Computer.FileSystem.CreateDirectory(lcFolder)
            End If

            ' There are three outcomes: the subkey is missing, so it is created; the value is
            ' missing, so lcStat is empty; otherwise lcStat holds the stored string. Opening
            ' LocalMachine for writing can throw without rights, and that lands in the Catch and
            ' returns False.
            If My.Computer.Registry.LocalMachine.OpenSubKey(GetStringValue("msg3"), True) Is Nothing Then
                My.Computer.Registry.LocalMachine.CreateSubKey(GetStringValue("msg3"))
                lcOut = String.Format(GetStringValue("msg5"), System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
                If My.Computer.FileSystem.FileExists(lcOut) = True Then
                    lcStat = ""
                End If
            ElseIf My.Computer.Registry.LocalMachine.OpenSubKey(GetStringValue("msg3"), True).GetValue(GetStringValue("msg4")) Is Nothing Then
                lcStat = ""
            Else
                lcStat = My.Computer.Registry.LocalMachine.OpenSubKey(GetStringValue("msg3"), True).GetValue(GetStringValue("msg4")).ToString
            End If


            loInfo = New ComputerInfo
            ' msg2 plus lcHD is the key for both Crypt2 and Filing, so a registry value or file is
            ' decoded with the key of the machine reading it.
            lcHD = loInfo.GetKey()


            lcPKey = ""

            loCrypt = New Crypt
            Crypt2.EncryptionAlgorithm = Crypt2.Algorithm.Rijndael
            Crypt2.Encoding = Crypt2.EncodingType.Base64
            Crypt2.Key = GetStringValue("msg2") + lcHD


            ' First run: the registry value and the hidden file are written with the same start
            ' date.
            If lcStat = GetStringValue("msg6") Then
                ldNow = GetCurrentDate()

                lcOutFull = String.Format(GetStringValue("msg5"), System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))


                loFile = New Filing
                loData = New TempJob2

                ' The start date is the later of the msg8 date and now. If msg8 parses to a date
                ' before today, today is used.
                lcStatDate = CDate(GetStringValue("msg8"))

                If CDate(ldNow) > CDate(GetStringValue("msg8")) Then
                    lcStatDate = ldNow
                End If


                ' A file that already exists on first run is reported with code 1 and fails.
                If My.Computer.FileSystem.FileExists(lcOutFull) = True Then
                    SendEmail(GetStringValue("msg55"), String.Format("Stat: {0}{1}{1}P: {2}", lcHD, vbCrLf, 1), GetStringValue("msg39"))
                    Return False
                End If


                ' The file stores the start date in the msg7 format in size, with width empty.
                loData.size = (CDate(lcStatDate)).ToString(GetStringValue("msg7"))
                loData.width = ""


                loFile.SaveFile(lcOutFull, loData, GetStringValue("msg2") + lcHD)

                ' After every write or read of the file, its timestamps are reset to the msg9 and
                ' msg10 dates and it is marked Hidden.
                File.SetCreationTime(lcOutFull, CDate(GetStringValue("msg9")))
                File.SetLastWriteTime(lcOutFull, CDate(GetStringValue("msg10")))
                File.SetLastAccessTime(lcOutFull, CDate(GetStringValue("msg10")))
                File.SetAttributes(lcOutFull, FileAttributes.Hidden)

                loData = Nothing

                '*********************Updating Reg*********************

                Crypt2.EncryptString((CDate(lcStatDate)).ToString(GetStringValue("msg7")))
                ' The registry gets the same msg7-formatted date, encrypted, so both stores carry
                ' one date string.
                My.Computer.Registry.LocalMachine.OpenSubKey(GetStringValue("msg3"), True).SetValue(GetStringValue("msg4"), Crypt2.Content)

                '*********************Returning Result*********************

                lcDateTime = CDate(lcStatDate).AddDays(15)
                ' TimeSpan.Days truncates. A start 15 days ahead at the same time gives 15; 14.9
                ' days gives 14.
                Dim timeUntil As New TimeSpan(lcDateTime.Ticks - ldNow.Ticks)
                Dim noOfDays As Integer = timeUntil.Days
                Dim lcPlus As String = ""
                ' The plural suffix is dropped only for exactly 1, so 0 and 15 both get "s".
                If noOfDays <> 1 Then
                    lcPlus = "s"
                End If

                lcPictureShow = String.Format(GetStringValue("msg1"), noOfDays.ToString(), lcPlus)

                Return True


            Else

                Crypt2.Content = lcStat
                ' Decrypting the registry value gives either a date, which takes the date path, or
                ' other text, which takes the machine-marker path.
                Crypt2.DecryptString()
                lcStatFile = Crypt2.Content

                If IsDate(lcStatFile) = True Then

                    ldNow = GetCurrentDate()

                    lcOutFull = String.Format(GetStringValue("msg5"), System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))

                    loFile = New Filing
                    loData = New TempJob2

                    If My.Computer.FileSystem.FileExists(lcOutFull) = True Then
                        loFile.LoadFile(lcOutFull, loData, GetStringValue("msg2") + lcHD)

                        File.SetCreationTime(lcOutFull, CDate(GetStringValue("msg9")))
                        File.SetLastWriteTime(lcOutFull, CDate(GetStringValue("msg10")))
                        File.SetLastAccessTime(lcOutFull, CDate(GetStringValue("msg10")))
                        File.SetAttributes(lcOutFull, FileAttributes.Hidden)

                        ' The file date and the registry date are compared trimmed and uppercased.
                        ' A mismatch is reported with code 2.
                        If lcStatFile.Trim().ToUpper() <> loData.size.Trim().ToUpper() Then
                            SendEmail(GetStringValue("msg55"), String.Format("Stat: {0}{1}{1}P: {2}", lcHD, vbCrLf, 2), GetStringValue("msg39"))
                            Return False
                        End If

                    Else
                        ' With no file, the file is rebuilt from the registry date, so only the
                        ' registry copy has to survive.
                        loData.size = lcStatFile
                        loData.width = ""

                        loFile.SaveFile(lcOutFull, loData, GetStringValue("msg2") + lcHD)

                        File.SetCreationTime(lcOutFull, CDate(GetStringValue("msg9")))
                        File.SetLastWriteTime(lcOutFull, CDate(GetStringValue("msg10")))
                        File.SetLastAccessTime(lcOutFull, CDate(GetStringValue("msg10")))
                        File.SetAttributes(lcOutFull, FileAttributes.Hidden)

                        loData = Nothing
                    End If

                    ldBK = CDate(lcStatFile)

                    ' The window includes its last moment. Start on the 1st at 10:00 and now the
                    ' 16th at 10:00 passes with 0 days; one tick later it is reported with code 3.
                    If ldBK.AddDays(15) >= ldNow Then
                        lcDateTime = (ldBK).AddDays(15)
                        Dim timeUntil As New TimeSpan(lcDateTime.Ticks - ldNow.Ticks)
                        Dim noOfDays As Integer = timeUntil.Days
                        Dim lcPlus As String = ""
                        If noOfDays <> 1 Then
                            lcPlus = "s"
                        End If
                        lcPictureShow = String.Format(GetStringValue("msg1"), noOfDays.ToString(), lcPlus)
                        Return True

                    Else
                        SendEmail(GetStringValue("msg55"), String.Format("Stat: {0}{1}{1}P: {2}", lcHD, vbCrLf, 3), GetStringValue("msg39"))
                        Return False

                    End If
                Else
                    ' lcStatFileO is the encryption of the trimmed, uppercased lcHD. The registry
                    ' value passes when decrypting it yields that same text.
                    Crypt2.EncryptString(lcHD.Trim().ToUpper())

                    lcStatFileO = Crypt2.Content

                    Crypt2.Content = lcStat
                    Crypt2.DecryptString()

                    If Crypt2.Content.Trim().ToUpper() = lcStatFileO.Trim().ToUpper() Then

                        llBntDown = False
                        loDataO = New TempJob2
                        lcOutFullO = String.Format(GetStringValue("msg5"), System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
                        loFileO = New Filing
                        ' On a match, the raw registry value is copied into the file's width, so
                        ' the file can restore the registry later.
                        loDataO.width = lcStat
                        loFileO.SaveFile(lcOutFullO, loDataO, GetStringValue("msg2") + lcHD)

                        File.SetCreationTime(lcOutFullO, CDate(GetStringValue("msg9")))
                        File.SetLastWriteTime(lcOutFullO, CDate(GetStringValue("msg10")))
                        File.SetLastAccessTime(lcOutFullO, CDate(GetStringValue("msg10")))
                        File.SetAttributes(lcOutFullO, FileAttributes.Hidden)

                        Return True
                    Else
                        lcOutFullO = String.Format(GetStringValue("msg5"), System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))


                        ' On no match, the file is the fallback: first its width is tried as the
                        ' marker, then its size as a date. Codes 4, 5 and 6 mark an expired date,
                        ' no usable content, and no file.
                        If My.Computer.FileSystem.FileExists(lcOutFullO) = True Then
                            loDataO = New TempJob2
                            loFileO = New Filing
                            loFileO.LoadFile(lcOutFullO, loDataO, GetStringValue("msg2") + lcHD)
                            lcRetDate = loDataO.width
                            File.SetCreationTime(lcOutFullO, CDate(GetStringValue("msg9")))
                            File.SetLastWriteTime(lcOutFullO, CDate(GetStringValue("msg10")))
                            File.SetLastAccessTime(lcOutFullO, CDate(GetStringValue("msg10")))
                            File.SetAttributes(lcOutFullO, FileAttributes.Hidden)

                            Crypt2.Content = lcRetDate
                            Crypt2.DecryptString()

                            If Crypt2.Content.Trim().ToUpper() = lcStatFileO.Trim().ToUpper() Then
                                ' A marker recovered from the file is written back to the registry
                                ' unchanged, so the next run passes on the registry alone.
                                My.Computer.Registry.LocalMachine.OpenSubKey(GetStringValue("msg3"), True).SetValue(GetStringValue("msg4"), lcRetDate)

                                llBntDown = False

                                Return True

                            ElseIf IsDate(loDataO.size) Then
                                ldNow = GetCurrentDate()
                                lcDateTime = CDate(loDataO.size)


                                Crypt2.EncryptString(lcDateTime.ToString(GetStringValue("msg7")))
                                ' A date recovered from the file is re-encrypted into the registry
                                ' before the 15-day test, so it is restored even when the test
                                ' then fails.
                                My.Computer.Registry.LocalMachine.OpenSubKey(GetStringValue("msg3"), True).SetValue(GetStringValue("msg4"), Crypt2.Content)

                                If lcDateTime.AddDays(15) >= ldNow Then

                                    Dim timeUntil As New TimeSpan((lcDateTime).AddDays(15).Ticks - ldNow.Ticks)
                                    Dim noOfDays As Integer = timeUntil.Days
                                    Dim lcPlus As String = ""
                                    If noOfDays <> 1 Then
                                        lcPlus = "s"
                                    End If
                                    lcPictureShow = String.Format(GetStringValue("msg1"), noOfDays.ToString(), lcPlus)
                                    Return True
                                Else
                                    SendEmail(GetStringValue("msg55"), String.Format("Stat: {0}{1}{1}P: {2}", lcHD, vbCrLf, 4), GetStringValue("msg39"))
                                    Return False
                                End If
                            Else
                                SendEmail(GetStringValue("msg55"), String.Format("Stat: {0}{1}{1}P: {2}", lcHD, vbCrLf, 5), GetStringValue("msg39"))
                                Return False
                            End If

                        Else
                            SendEmail(GetStringValue("msg55"), String.Format("Stat: {0}{1}{1}P: {2}", lcHD, vbCrLf, 6), GetStringValue("msg39"))
                            Return False
                        End If

                    End If

                End If


            End If
        Catch ex As Exception
            ' Any exception fails the whole check and sends the full error report. True only ever
            ' comes from the explicit branches above.
            SendEmail(GetStringValue("msg55"), GetFullErrorReport(ex), GetStringValue("msg39"))
            Return False
        End Try

    End Function

    Private Sub RunCBMonitor(ByVal tlStart As Boolean)
        UpdateLstAction()

        If loMain.Properties.MonitorClipboard Then
            ' Each direction acts only on a state change: False stops a running timer and True
            ' starts a stopped one. A repeated call in the same direction changes nothing beyond
            ' ldLastAction.
            If tlStart = False And timerCB.Enabled = True Then
                timerCB.Stop()
                timerCB.Enabled = False

                mnuPause.Text = GetStringValue("cb_resume")
                sbtnCB.ToolTipText = GetStringValue("cb_stopped")

                NFCB.Text = GetStringValue("cb_monitor_txt_stop")
                NFCB.BalloonTipTitle = GetStringValue("cb_monitor_txt")
                NFCB.BalloonTipText = GetStringValue("cb_monitor_stop")
                NFCB.BalloonTipIcon = ToolTipIcon.Warning
                NFCB.Visible = True
                NFCB.ShowBalloonTip(5000)


                sbtnCB.Image = Global.Obmeto.ImageGrabber.My.Resources.Resources.clipboard_err
                mnuPause.Image = Global.Obmeto.ImageGrabber.My.Resources.Resources.clipboard_err

            ElseIf tlStart = True And timerCB.Enabled = False Then
                ' The clipboard is emptied before the timer starts, so text copied earlier is gone
                ' when ticks begin.
                My.Computer.Clipboard.Clear()
                timerCB.Enabled = True
                timerCB.Start()

                ' The pause label depends on PauseCBM: 1 uses the singular text, above 1 appends
                ' "s", and 0 or less shows the generic tray text.
                If loMain.Properties.PauseCBM = 1 Then
                    mnuPause.Text = String.Format(GetStringValue("pause_for"), loMain.Properties.PauseCBM.ToString())
                ElseIf loMain.Properties.PauseCBM > 1 Then
                    mnuPause.Text = String.Format(GetStringValue("pause_for"), loMain.Properties.PauseCBM.ToString()) & "s"
                Else
                    mnuPause.Text = GetStringValue("pause_cbm_tray")
                End If

                sbtnCB.ToolTipText = GetStringValue("cb_enabled")

                NFCB.Text = GetStringValue("cb_monitor_txt")
                NFCB.BalloonTipTitle = GetStringValue("cb_monitor_txt")
                NFCB.BalloonTipText = GetStringValue("cb_monitor_start")
                NFCB.BalloonTipIcon = ToolTipIcon.Info
                NFCB.Visible = True
                NFCB.ShowBalloonTip(5000)

                sbtnCB.Image = Global.Obmeto.ImageGrabber.My.Resources.Resources.clipboard1
                mnuPause.Image = Global.Obmeto.ImageGrabber.My.Resources.Resources.clipboard1

            End If
        Else
            ' With monitoring turned off in settings, the icon is hidden and the timer stopped
            ' whatever tlStart is. This lets the tray check in FormClosing close normally again.
            NFCB.Visible = False
            timerCB.Stop()
            timerCB.Enabled = False

        End If

    End Sub

    Private Sub AddTitle(ByVal tcTitle As String)
        ' The autocomplete list grows only when loMain.Properties.AddTitle returns True, so the
        ' two lists change together.
        If loMain.Properties.AddTitle(tcTitle) = True Then
            txtTitle.AutoCompleteCustomSource.Add(tcTitle)
        End If
    End Sub

    Private Sub chkNames_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNames.CheckedChanged
        UpdateLstAction()
        txtName.Enabled = chkNames.Checked
        ' treLinks must have a selected node, since its Name indexes loMain.Jobs; the job's Rename
        ' flag mirrors the box.
        loMain.Jobs(treLinks.SelectedNode.Name).Rename = chkNames.Checked
        If chkNames.Checked = True Then
            ' In VB, a string compared with = Nothing is also True for "", so an empty box gets
            ' DefaultName too.
            If txtName.Text = Nothing Then
                txtName.Text = loMain.Properties.DefaultName
            End If
            txtName.Focus()
        End If
    End Sub

End Class
