' Runs the main form's clipboard monitor, tray icon and several toolbar and menu actions. A timer
' reads the clipboard text and splits it into lines. Each line must not already be a job, must not
' have been taken from the clipboard before (loCBLinks), must match the monitored hosts and must
' not match the ignored hosts; it is then added and started, and a balloon tip reports the count.
' Pausing the monitor can schedule a resume, which a second timer fires once Now passes
' ldNextResume. Many handlers call UpdateLstAction first, and handlers that open dialogs set
' SharedClass.ObmetoParentForm back to this form afterwards.
Imports Obmeto.CommonLib
Imports Obmeto.ImageGrabber.Hosts

Partial Public Class frmMain2
  Inherits System.Windows.Forms.Form

  Private Structure BeforeUpdateValues
    Public Property Title() As String
    Public Property Destination() As String
    Public Property Tag() As String
    Public Property Name() As String
  End Structure

  ''' <summary>
  ''' Builds the text for the ignore-list editor. Existing expressions are split on ';', blank ones
  ''' are dropped, and each is written trimmed as "entry;" on its own line; the link of each
  ''' selected image follows. Example: "a; ;b" plus one selected link gives "a;", "b;" and "link;"
  ''' on three lines.
  ''' </summary>
  Private Sub tsbIgnore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbIgnore.Click
    Dim lcIgnore As String
    Dim laList() As String
    Dim lcList As String

    UpdateLstAction()
    If lstImages.SelectedItems.Count > 0 Then
      lcIgnore = Nothing

      ' In Visual Basic a string compared with Nothing is treated as empty text, so this test
      ' skips both a null and an empty list.
      If Me.loMain.Properties.IgnoreExpressions <> Nothing Then
        laList = Me.loMain.Properties.IgnoreExpressions.Split(";"c)

        For Each lcList In laList
          If Trim(lcList) <> Nothing Then lcIgnore &= Trim(lcList) & ";" & vbCrLf
        Next lcList
      End If

      For Each loSelItem As ListViewItem In lstImages.SelectedItems
        ' The list row index doubles as the PhotoList index of the job for the selected tree node,
        ' so rows must stay in PhotoList order.
        lcIgnore &= loMain.Jobs(treLinks.SelectedNode.Name).PhotoList(loSelItem.Index).Link & ";" & vbCrLf
      Next


      Dim xfTextEdit As New frmTextEdit
      xfTextEdit.TextEdit = lcIgnore

      If xfTextEdit.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
        ' Line breaks become spaces, but entries stay separated by ';'. The Trim when the list is
        ' read again removes the spaces.
        loMain.Properties.IgnoreExpressions = xfTextEdit.TextEdit.Replace(vbCrLf, " ")
        loMain.Properties.Save()
      End If
      ' The dialog may have made itself the shared parent form, as frmStats does on Load, so this
      ' form is set back here.
      SharedClass.ObmetoParentForm = Me
    End If
  End Sub

  Private Sub btnSaveCookies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveCookies.Click
    Dim lcCookies As String
    lcCookies = Me.web.Document.Cookie
    Stop
  End Sub

  Private Sub lnkPage_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPage.LinkClicked
    UpdateLstAction()
    ' Process.Start on the link text hands it to the shell, which opens the default handler for
    ' that address.
    If lnkPage.Text <> Nothing Then
      Process.Start(lnkPage.Text)
    End If
  End Sub

  ''' <summary>
  ''' Opens the links of the selected images through the shell, in selection order, stopping after
  ''' 10 so a large selection cannot launch an unbounded number of browser windows.
  ''' </summary>
  Private Sub OpenInBrowser()
    Dim lnCount As Integer
    Dim lcLink As String

    UpdateLstAction()

    If lstImages.SelectedItems.Count > 0 Then
      lcLink = Nothing
      lnCount = 0

      For Each loSelItem As ListViewItem In lstImages.SelectedItems
        If lnCount < 10 Then
          lcLink = loMain.Jobs(treLinks.SelectedNode.Name).PhotoList(loSelItem.Index).Link
          Process.Start(lcLink)
          lnCount += 1
        Else
          Exit For
        End If
      Next
    End If
  End Sub

  Private Sub mnuBrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBrow.Click
    OpenInBrowser()
  End Sub

  Private Sub tsbBrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBrow.Click
    OpenInBrowser()
  End Sub


  Private Sub txtTitle_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtTitle.PreviewKeyDown
    If e.Control = True And e.KeyCode = Keys.V Then
      If My.Computer.Clipboard.GetText.ToLower.StartsWith("http://") Then
        txtTitle.ShortcutsEnabled = False
        e.IsInputKey = False
        LinksFromCB()
      End If
    End If
  End Sub

  Private Sub btnCounters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCounters.Click
    ShowStats()
  End Sub

  ''' <summary>
  ''' frmStats returns OK only after its counters were reset, so settings are saved and the counter
  ''' label refreshed only in that case.
  ''' </summary>
  Private Sub ShowStats()
    UpdateLstAction()
    Dim xfStats As New frmStats(loMain.Properties.Stats)
    If xfStats.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      loMain.Properties.Save()
      SetCountersLabel()
    End If
    SharedClass.ObmetoParentForm = Me
  End Sub


  Private Sub timerCB_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerCB.Tick
    Dim lcCB As String
    Dim lnCount As Integer

    ' The whole tick, including the auto-download check, is skipped while a download is running.
    If llDownloading = False Then
      lcCB = My.Computer.Clipboard.GetText
      If lcCB.Trim <> Nothing Then
        lnCount = 0
        ' Lines are split on LF alone. The CR left by CRLF text is removed by the Trim calls in
        ' the checks, but loCBLinks stores the untrimmed line.
        lbMultiple = lcCB.Split(vbLf).Length > 1

        For Each lcCBSplit In lcCB.Split(vbLf)
          ' Because the clipboard is read again on every tick, the loCBLinks check keeps the same
          ' copied link from being added again each time.
          If Not loMain.Jobs.ContainsMainPage(lcCBSplit.Trim) And lcCBSplit.Trim <> String.Empty And lcCBSplit.Trim <> Nothing And Not loCBLinks.Contains(lcCBSplit) And IsLinkMonitered(lcCBSplit) And Not IsLinkIgnored(lcCBSplit) Then
            ' A link is counted, remembered and started only if AddLink accepts it.
            If AddLink(lcCBSplit.Trim) Then
              lnCount += 1
              loCBLinks.Add(lcCBSplit)
              GoLink()
            End If
          End If
        Next

        ' The balloon text picks the single or plural wording for both links and tasks. Example: 3
        ' links added with 5 jobs in total gives the plural add text formatted with 3, followed by
        ' the plural task text formatted with 5. When nothing was added, no balloon is shown.
        If lnCount = 1 Then
          If loMain.Jobs.Count = 1 Then
            NFCB.ShowBalloonTip(3000, SharedClass.GetStringValue("cb_monitor_add"), SharedClass.GetStringValue("cb_monitor_add_single") & " - " & SharedClass.GetStringValue("cb_monitor_txt_task_s"), ToolTipIcon.Info)
          Else
            NFCB.ShowBalloonTip(3000, SharedClass.GetStringValue("cb_monitor_add"), SharedClass.GetStringValue("cb_monitor_add_single") & " - " & String.Format(SharedClass.GetStringValue("cb_monitor_txt_task_p"), loMain.Jobs.Count), ToolTipIcon.Info)
          End If
          UpdateLstAction()
        ElseIf lnCount > 1 Then
          If loMain.Jobs.Count = 1 Then
            NFCB.ShowBalloonTip(3000, SharedClass.GetStringValue("cb_monitor_add"), String.Format(SharedClass.GetStringValue("cb_monitor_add_plural"), lnCount) & " - " & SharedClass.GetStringValue("cb_monitor_txt_task_s"), ToolTipIcon.Info)
          Else
            NFCB.ShowBalloonTip(3000, SharedClass.GetStringValue("cb_monitor_add"), String.Format(SharedClass.GetStringValue("cb_monitor_add_plural"), lnCount) & " - " & String.Format(SharedClass.GetStringValue("cb_monitor_txt_task_p"), loMain.Jobs.Count), ToolTipIcon.Info)
          End If
          UpdateLstAction()
        End If
      End If

      CheckAutoDownload()
    End If
  End Sub

  ''' <summary>
  ''' AutoDownload is a number of idle minutes, and 0 or less turns the feature off. Example: with 5
  ''' and ldLastAction at 10:00, the first tick after 10:05 starts DownloadAll if any job is
  ''' unfinished.
  ''' </summary>
  Private Sub CheckAutoDownload()
    If loMain.Properties.AutoDownload > 0 Then
      If ldLastAction.AddMinutes(loMain.Properties.AutoDownload) < Now And loMain.Jobs.GetJobsUnfinished.Count > 0 Then
        DownloadAll()
      End If
    End If
  End Sub

  ''' <summary>
  ''' An empty host list means every link is monitored. Otherwise a link matches when, ignoring
  ''' letter case, it contains any non-blank ';'-separated entry; if none matches, lbRet's False is
  ''' returned.
  ''' </summary>
  Private Function IsLinkMonitered(ByVal tcLink As String) As Boolean
    Dim lbRet As Boolean = False
    If loMain.Properties.HostsMonitored = Nothing Then
      Return True
    Else
      For Each lcHost In loMain.Properties.HostsMonitored.Split(";"c)
        If lcHost.Trim <> Nothing Then
          If tcLink.ToLower.Contains(lcHost.Trim.ToLower) Then
            Return True
          End If
        End If
      Next
      Return lbRet
    End If
  End Function

  ''' <summary>
  ''' The same matching as IsLinkMonitered, but an empty list means no link is ignored.
  ''' </summary>
  Private Function IsLinkIgnored(ByVal tcLink As String) As Boolean
    Dim lbRet As Boolean = False
    If loMain.Properties.HostsIgnored = Nothing Then
      Return False
    Else
      For Each lcHost In loMain.Properties.HostsIgnored.Split(";"c)
        If lcHost.Trim <> Nothing Then
          If tcLink.ToLower.Contains(lcHost.Trim.ToLower) Then
            Return True
          End If
        End If
      Next
      Return lbRet
    End If
  End Function

  Private Sub SetNFText()
    ' The tray tooltip is changed only while the icon is visible, with separate texts for zero
    ' jobs, one job and several jobs.
    If NFCB.Visible Then
      If loMain.Jobs.Count = 0 Then
        NFCB.Text = SharedClass.GetStringValue("cb_monitor_txt")
      ElseIf loMain.Jobs.Count = 1 Then
        NFCB.Text = SharedClass.GetStringValue("cb_monitor_txt") & " - " & SharedClass.GetStringValue("cb_monitor_txt_task_s")
      Else
        NFCB.Text = SharedClass.GetStringValue("cb_monitor_txt") & " - " & String.Format(SharedClass.GetStringValue("cb_monitor_txt_task_p"), loMain.Jobs.Count)
      End If
    End If
  End Sub

  Private Sub NFCB_BalloonTipClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles NFCB.BalloonTipClicked
    UpdateLstAction()
    If Me.Visible Then
      If WindowState = FormWindowState.Minimized Then
        WindowState = FormWindowState.Normal
      End If
    Else
      Me.Visible = True
      WindowState = FormWindowState.Normal
    End If
    ' Turning TopMost on and straight off brings the window to the front without keeping it above
    ' other windows.
    TopMost = True
    TopMost = False
  End Sub


  ''' <summary>
  ''' The clipboard is cleared only if it still contains the most recently taken link (ignoring
  ''' letter case). The taken-link list is emptied either way.
  ''' </summary>
  Private Sub CleanCB()
    If loCBLinks.Count > 0 Then
      If My.Computer.Clipboard.GetText.ToLower.Contains(loCBLinks.Item(loCBLinks.Count - 1).ToLower) Then
        My.Computer.Clipboard.Clear()
      End If
      loCBLinks.Clear()
    End If
  End Sub

  ''' <summary>
  ''' Does nothing for a link that was not taken from the clipboard. The link is removed from the
  ''' list only when the clipboard holds text, so with a non-text clipboard it stays tracked.
  ''' </summary>
  Private Sub CleanCB(ByVal tcLink As String)
    If loCBLinks.Contains(tcLink) Then
      If My.Computer.Clipboard.ContainsText Then
        If My.Computer.Clipboard.GetText.ToLower.Contains(tcLink.ToLower) Then
          My.Computer.Clipboard.Clear()
        End If
        loCBLinks.Remove(tcLink)
      End If
    End If
  End Sub


  Private Sub NFCB_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NFCB.MouseDoubleClick
    UpdateLstAction()
    If Me.Visible Then
      If WindowState = FormWindowState.Minimized Then
        WindowState = FormWindowState.Normal
      End If
    Else
      Me.Visible = True
      WindowState = FormWindowState.Normal
    End If
    TopMost = True
    TopMost = False
  End Sub


  Private Sub sbtnCB_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtnCB.ButtonClick
    ' Toggles the monitor, using the timer's Enabled state as the on/off flag.
    RunCBMonitor(Not timerCB.Enabled)
  End Sub

  Private Sub sbtnStats_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtnStats.ButtonClick
    ShowStats()
  End Sub

  Private Sub sbtnUpdate_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtnUpdate.ButtonClick
    UpdateLstAction()

    ' Sets LastUpdateCheck but does not save the settings.
    Me.loMain.Settings.CheckForUpdates(False, SharedClass.SelectedLanguage.Code)
    Me.loMain.Properties.LastUpdateCheck = Now
  End Sub

  Private Sub timerResumeCB_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerResumeCB.Tick
    ' The resume timer stops itself before it restarts the monitor, so it fires only once per
    ' pause.
    If Now > ldNextResume Then
      timerResumeCB.Stop()
      RunCBMonitor(True)
    End If
  End Sub

  Private Sub mnuPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPause.Click
    UpdateLstAction()
    If timerCB.Enabled Then
      ' With PauseCBM at 0 the monitor stays off until the user resumes it. Example: 15 minutes
      ' from 14:00 resumes on the first resume-timer tick after 14:15.
      If loMain.Properties.PauseCBM > 0 Then
        ldNextResume = Now.AddMinutes(loMain.Properties.PauseCBM)
        timerResumeCB.Start()
      End If
      RunCBMonitor(False)
    Else
      RunCBMonitor(True)
    End If
  End Sub

  Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
    UpdateLstAction()
    llClose = True
    Me.Close()
  End Sub

  Private Sub mnuShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShow.Click
    UpdateLstAction()
    If Me.Visible Then
      If WindowState = FormWindowState.Minimized Then
        WindowState = FormWindowState.Normal
      End If
    Else
      Me.Visible = True
      WindowState = FormWindowState.Normal
    End If
    TopMost = True
    TopMost = False
  End Sub


  Private Sub mnuDownAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDownAll.Click
    DownloadAll()
  End Sub

  Private Sub ctxTray_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ctxTray.Opening
    ' Show is offered only while the window is hidden. The download and remove items append the
    ' relevant job count when it is above zero.
    mnuShow.Enabled = Not Me.Visible
    If loMain.Jobs.Count > 0 Then
      mnuDownAll.Text = String.Format("{0} ({1})", SharedClass.GetStringValue("down_all"), loMain.Jobs.Count)
    Else
      mnuDownAll.Text = SharedClass.GetStringValue("down_all")
    End If
    If loMain.Jobs.GetJobsFinished().Count > 0 Then
      mnuRemFin.Text = String.Format("{0} ({1})", SharedClass.GetStringValue("rem_fin"), loMain.Jobs.GetJobsFinished().Count)
    Else
      mnuRemFin.Text = SharedClass.GetStringValue("rem_fin")
    End If
  End Sub

  Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
    UpdateLstAction()
    llClose = True
    Me.Close()
  End Sub


  Private Sub mnuRemFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemFin.Click
    RemoveFinished()
  End Sub

  Private Sub btnRemFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemFin.Click
    RemoveFinished()
  End Sub

  Private Sub ctxReloadIE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxReloadIE.Click
    ReloadPage(True)
  End Sub

  Private Sub ctxReloadLnk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxReloadLnk.Click
    ReloadPage(False)
  End Sub

  ''' <summary>
  ''' Loads the selected job's page again, through the browser when tlThroughIE is set.
  ''' </summary>
  Private Sub ReloadPage(ByVal tlThroughIE As Boolean)
    UpdateLstAction()
    ' Does nothing without a selected job. Otherwise the view and the job's photo list are cleared
    ' before the page loads again.
    If Not (treLinks.SelectedNode Is Nothing) Then
      Clear()
      loMain.Jobs(treLinks.SelectedNode.Name).PhotoList.Clear()
      loMain.Jobs(treLinks.SelectedNode.Name).LoadThroughIE = tlThroughIE
      ' The page loads at once only when no other job is loading; otherwise PutToWait queues the
      ' job.
      If loMain.Jobs.GetLoadingJobs.Count = 0 Then
        loMain.Jobs(treLinks.SelectedNode.Name).LoadMainPage()
      Else
        loMain.Jobs(treLinks.SelectedNode.Name).PutToWait()
      End If
      GetStatus()
    End If
  End Sub

  Private Sub ctxReloadIE_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ctxReloadIE.Paint
    ' Enabled state is set while the item paints, so the reload entries follow the current tree
    ' selection.
    ctxReloadIE.Enabled = Not treLinks.SelectedNode Is Nothing
  End Sub

  Private Sub ctxReloadLnk_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ctxReloadLnk.Paint
    ctxReloadLnk.Enabled = Not treLinks.SelectedNode Is Nothing
  End Sub

  ''' <summary>
  ''' Editing any of the four fields counts as user activity.
  ''' </summary>
  Private Sub txtTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTitle.TextChanged
    UpdateLstAction()
  End Sub

  Private Sub txtDestination_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDestination.TextChanged
    UpdateLstAction()
  End Sub

  Private Sub txtTag_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTag.TextChanged
    UpdateLstAction()
  End Sub

  Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
    UpdateLstAction()
  End Sub

  Private Sub btnBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStats2.Click
    UpdateLstAction()

    Dim xfStats2 As New frmStats2
    ' Abort from frmStats2 leads to a confirmation, and Yes closes the application.
    If xfStats2.ShowDialog(Me) = Windows.Forms.DialogResult.Abort Then
      If SharedClass.ObmetoMsgBox(SharedClass.GetStringValue("msg46"), SharedClass.MessageBoxType.mbQue, SharedClass.GetStringValue("msg47")) = Windows.Forms.DialogResult.Yes Then
        llClose = True
        Me.Close()
      End If
    End If
  End Sub


  Private Sub loBkwReg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles loBkwPanels.DoWork
    ' FormatStat runs in the background worker, and its Boolean result decides the branch in the
    ' completion handler.
    e.Result = FormatStat()
  End Sub

  Private Sub loBkwReg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles loBkwPanels.RunWorkerCompleted
    btnStats2.Visible = llBntDown

    ' The title combines LongName, GetLatestVersion and lcPictureShow.
    Me.Text = loMain.Settings.LongName & " " & loMain.Settings.GetLatestVersion() & lcPictureShow

    ' On a False result the selected job is cancelled unless the download button's Tag is "D", and
    ' StatsUpdate runs. Otherwise the feedback prompt appears when LastFeedback is more than 7
    ' days old and lcPictureShow is empty. Example: feedback given 10 days ago is before Now minus
    ' 7 days, so Feedback runs.
    If e.Result = False Then
      If btnDownloadPics.Tag <> "D" Then
        loMain.Jobs(treLinks.SelectedNode.Name).Cancel()
      End If
      StatsUpdate()
    ElseIf loMain.Properties.LastFeedback < Now.AddDays(-7) And lcPictureShow = "" Then
      Feedback()
    End If
  End Sub

End Class
