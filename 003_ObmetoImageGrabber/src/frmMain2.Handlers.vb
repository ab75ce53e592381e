' Handlers for the main window that keep its panels, tree and image list in step with the download
' jobs held in loMain.Jobs. Each job is found by the Name of its tree node, so nearly every
' handler reads treLinks.SelectedNode.Name and uses it as the key into Jobs. Events raised by
' loMain report status, thumbnails, page loads, time-outs and finished images, and these handlers
' copy that state into the selected job's view. User edits in the text boxes, check boxes and
' radio buttons are written back into the same job. The row index in lstImages matches the photo's
' index in the job's PhotoList, so every add and remove is done on both together. The flags
' llDownloading, lbDownloadAll and lbStartDownloading decide whether a finished or loaded job
' starts the next download or waits in the queue.
#Region " Imports "

Imports Obmeto.CommonLib, System.Windows.Forms, System.Drawing, System.IO, System.Text.RegularExpressions, System.Collections.Generic, System.ComponentModel

#End Region ' Imports 

Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form

#Region " Main Events "

    ''' <summary>
    ''' Status reports arrive for every job, but the progress bar and label are changed only when
    ''' the report's key is the selected node's, so a background job cannot overwrite the panel of
    ''' the job being viewed.
    ''' </summary>
    Private Sub loMain_StatusUpdated(ByVal tcKey As String, ByVal tcDescription As String, ByVal tnPercent As Integer) Handles loMain.StatusUpdated
        UpdateLstAction()
        If treLinks.SelectedNode.Name = tcKey Then
            ' A report above 100 is capped here, so the progress bar is never given a value past
            ' the top of its usual range.
            If tnPercent > 100 Then tnPercent = 100
            pgb.Value = tnPercent
            ' While the job downloads, the main button turns into a cancel button. Its Tag "C" is
            ' what makes Download call Cancel on the next click instead of starting again.
            If loMain.Jobs(tcKey).Status = Job.MIG_Status.Downloading Then
                lblStatus1.Image = My.Resources.import21
                lstImages.Enabled = True
                btnDownloadPics.Image = My.Resources._stop
                btnDownloadPics.Text = SharedClass.GetStringValue("cancel_down")
                btnDownloadPics.Tag = "C"
                LockAll(True)
            ElseIf loMain.Jobs(tcKey).Status = Job.MIG_Status.LoadingLinks Then
                lblStatus1.Image = My.Resources.refresh
            End If
            lblStatus1.Text = tcDescription
            pnlInfo.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The image list key is the photo's index turned into text, so the thumbnail for row 3 is
    ''' stored under "3" and row 3's ImageKey is set to "3". Rows whose photo has no Thumb keep the
    ''' loading image that AddListItem gave them.
    ''' </summary>
    Private Sub loMain_ThumbLoaded(ByVal tnIndex As Integer, ByVal tcKey As String) Handles loMain.ThumbLoaded
        UpdateLstAction()
        If treLinks.SelectedNode.Name = tcKey Then
            If loMain.Jobs.Exists(treLinks.SelectedNode.Name) Then
                ' The index is checked against PhotoList before use, because photos can be removed
                ' as they download and a late event may point past the end.
                If loMain.Jobs(treLinks.SelectedNode.Name).PhotoList.Count > tnIndex And tnIndex >= 0 Then
                    If loMain.Jobs(treLinks.SelectedNode.Name).PhotoList(tnIndex).Thumb IsNot Nothing Then
                        imlLst.Images.Add(tnIndex, loMain.Jobs(treLinks.SelectedNode.Name).PhotoList(tnIndex).Thumb)
                        lstImages.Items(tnIndex).ImageKey = tnIndex
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' While lnTimeOutCount is below 4 (0 to 3) the same job reloads its main page. Once it reaches
    ''' 4 the job is given up with a message, and the next job waiting to load is started instead.
    ''' </summary>
    Private Sub loMain_TimeOut(ByVal tcKey As String) Handles loMain.TimeOut
        UpdateLstAction()
        ' The node lookup by key gives Nothing when no node has this key, so the label is only
        ' changed while the job is still in the tree.
        Dim loTree As TreeNode = treLinks.Nodes(tcKey)
        If lnTimeOutCount < 4 Then
            loMain.Jobs(tcKey).LoadMainPage()
            If Not loTree Is Nothing Then lblStatus1.Text = loMain.Jobs(tcKey).Status.ToString
        Else
            If Not loTree Is Nothing Then lblStatus1.Text = SharedClass.GetStringValue("timeout_exp")
            If Not loMain.Jobs.NextLoading Is Nothing Then loMain.Jobs.NextLoading.LoadMainPage()
        End If
    End Sub

#End Region ' MAin Events 

#Region " List "

    ''' <summary>
    ''' Columns are name, status and link. Column 1 (status) is the one ImageDownloadStatus rewrites
    ''' later. The row goes to the end of the list, so callers must add photos in PhotoList order to
    ''' keep row and photo indexes equal.
    ''' </summary>
    Private Sub AddListItem(ByVal toPhoto As Photo, ByVal tnIndex As Integer)
        Dim loItem As New ListViewItem(toPhoto.Name)
        loItem.SubItems.Add(toPhoto.StatusDescription)
        loItem.SubItems.Add(toPhoto.Link)
        loItem.ImageKey = SharedClass.GetStringValue("loading_l")
        lstImages.Items.Add(loItem)
    End Sub

#End Region ' list region

#Region " Menu Events "

    ''' <summary>
    ''' Checking the menu item asks the job to load thumbnails and switches to large icons.
    ''' Unchecking it goes back to the details view. The toolbar button is kept checked the same
    ''' way.
    ''' </summary>
    Private Sub mnuMin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMin.Click
        UpdateLstAction()
        If mnuMin.Checked Then
            loMain.Jobs(treLinks.SelectedNode.Name).LoadThumbs()
            lstImages.View = View.LargeIcon
        Else
            lstImages.View = View.Details
        End If
        tsbMin.Checked = mnuMin.Checked
    End Sub


#End Region ' Menu Events 

#Region " Tree Events "
    ''' <summary>
    ''' e.Node is the node about to be selected. Its thumbnail loading is cancelled, and otherwise
    ''' the title typed for the node still selected is saved into that job before AfterSelect
    ''' replaces txtTitle with the new job's name.
    ''' </summary>
    Private Sub treLinks_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles treLinks.BeforeSelect
        ' Se estiver carregando as miniaturas, cancelar o carregamento
        If loMain.Jobs(e.Node.Name).Status = Job.MIG_Status.LoadingThumbs Then
            loMain.Jobs(e.Node.Name).Cancel()
        Else
            Dim loLast As TreeNode = treLinks.SelectedNode
            If Not loLast Is Nothing Then
                loMain.Jobs(treLinks.SelectedNode.Name).JobName = txtTitle.Text
            End If

        End If
    End Sub

#End Region ' Tree Events

#Region " Web Events "
    Private Sub web_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles web.Navigated
        txtWebpageLink.Text = e.Url.ToString
    End Sub
#End Region ' Web Events

#Region " Buttons "

    ''' <summary>
    ''' Download all is offered only while no job is downloading.
    ''' </summary>
    Private Sub btnDownloadPics_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownloadPics.DropDownOpening
        btnDownladAll.Enabled = loMain.Jobs.GetDownloading.Count = 0
    End Sub

    Private Sub btnDownloadPics_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownloadPics.ButtonClick
        Download()
    End Sub

    ''' <summary>
    ''' The Tag of the main button chooses the action. With "D" the panel's title, tag and rename
    ''' settings are copied into the selected job and it either starts or is queued. With any other
    ''' tag the selected job is cancelled.
    ''' </summary>
    Private Sub Download()
        UpdateLstAction()

        ' Testing if destination is correct
        If txtDestination.Text = Nothing Then
            SharedClass.ObmetoMsgBox(SharedClass.GetStringValue("fill_dest"), SharedClass.MessageBoxType.Information)
            txtDestination.Select()
            txtDestination.Focus()
            Exit Sub
        End If

        If loMain.Jobs.Count > 0 Then

            If btnDownloadPics.Tag = "D" Then

                If TestPath() Then

                    JoinPanels()
                    llDownloading = True
                    lblTopTilte.Text = txtTitle.Text

                    loMain.Jobs(treLinks.SelectedNode.Name).JobName = txtTitle.Text
                    ' IIf returns Nothing when the box is unchecked, which clears the job's tag or
                    ' new name instead of keeping the old one.
                    loMain.Jobs(treLinks.SelectedNode.Name).Tag = IIf(chkTag.Checked, txtTag.Text, Nothing)
                    loMain.Jobs(treLinks.SelectedNode.Name).Rename = chkNames.Checked
                    loMain.Jobs(treLinks.SelectedNode.Name).NewName = IIf(chkNames.Checked, txtName.Text, Nothing)

                    SetGrouping()

                    LockAll(True)

                    ' The job starts at once when nothing else is downloading, or when it is
                    ' itself the one downloading. lbDownloadAll is cleared so that
                    ' loMain_JobDownloaded picks the next queued job instead of walking the tree.
                    If loMain.Jobs.GetDownloading.Count = 0 Or loMain.Jobs(treLinks.SelectedNode.Name).Status = Job.MIG_Status.Downloading Then
                        lbDownloadAll = False
                        loMain.Jobs(treLinks.SelectedNode.Name).DownloadAllImages(loMain.Properties.DowanloadTIFF)
                    Else
                        ' Both the job and its photos are marked as waiting. loMain_JobDownloaded
                        ' later starts it through NextToDownload when the running job ends.
                        loMain.Jobs(treLinks.SelectedNode.Name).PutToWait()
                        loMain.Jobs(treLinks.SelectedNode.Name).PhotoList.PutToWait()
                    End If
                Else
                    txtTitle.Focus()
                    txtTitle.Select()
                End If

            Else
                loMain.Jobs(treLinks.SelectedNode.Name).Cancel()
            End If

            GetStatus()

        End If

    End Sub

    Private Sub btnDownladAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownladAll.Click
        DownloadAll()
    End Sub

    ''' <summary>
    ''' The panel settings are written into the job selected at the time of the click. Selection
    ''' then jumps to the first node and that job starts. With lbDownloadAll set,
    ''' loMain_JobDownloaded moves to each following node in turn.
    ''' </summary>
    Private Sub DownloadAll()

        UpdateLstAction()

        If loMain.Jobs.Count > 0 Then

            If TestPath() Then

                JoinPanels()
                llDownloading = True
                lblTopTilte.Text = txtTitle.Text

                loMain.Jobs(treLinks.SelectedNode.Name).JobName = txtTitle.Text
                loMain.Jobs(treLinks.SelectedNode.Name).Tag = IIf(chkTag.Checked, txtTag.Text, Nothing)
                SetGrouping()

                LockAll(True)

                lbDownloadAll = True
                ' Changing the selection raises BeforeSelect and AfterSelect, so the panel now
                ' shows the first job before its download starts.
                treLinks.SelectedNode = treLinks.Nodes(0)
                loMain.Jobs(treLinks.SelectedNode.Name).DownloadAllImages(loMain.Properties.DowanloadTIFF)
                GetStatus()
            Else
                txtTitle.Focus()
                txtTitle.Select()
            End If

        End If
    End Sub

#End Region ' Buttons

#Region " Textboxes "

#Region " Destination "

    ''' <summary>
    ''' The value at focus is kept so that Validating can put it back when the new folder is
    ''' rejected.
    ''' </summary>
    Private Sub txtDestination_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDestination.GotFocus
        loBeforeValues.Destination = txtDestination.Text
    End Sub


    Private Sub txtDestination_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtDestination.KeyDown
        If e.Control And e.KeyCode = Keys.V Then
            If My.Computer.Clipboard.GetText.ToLower.StartsWith("http://") Then
                e.SuppressKeyPress = True
                LinksFromCB()
            Else
                e.SuppressKeyPress = True
                txtDestination.Text = My.Computer.Clipboard.GetText
            End If
        End If
    End Sub

    ''' <summary>
    ''' With no node selected, the last node is selected, or everything is removed when the tree is
    ''' empty. Otherwise a blank entry falls back to the job's folder, and a missing folder restores
    ''' the earlier text, keeps focus by cancelling and names the folder in the message. Only an
    ''' existing folder is stored in the job.
    ''' </summary>
    Private Sub txtDestination_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDestination.Validating
        If treLinks.SelectedNode Is Nothing Then
            If treLinks.Nodes.Count > 0 Then
                treLinks.SelectedNode = treLinks.Nodes(treLinks.Nodes.Count - 1)
            Else
                RemoveAllQuiet()
            End If
        Else
            If txtDestination.Text.Trim = Nothing Then
                txtDestination.Text = loMain.Jobs(treLinks.SelectedNode.Name).Destination
            ElseIf Not My.Computer.FileSystem.DirectoryExists(txtDestination.Text) Then
                Dim lcDir As String = txtDestination.Text
                txtDestination.Text = loBeforeValues.Destination
                e.Cancel = True
                ' The message's <FOLDER> marker is swapped for the rejected path, so typing
                ' "D:\Pics" when it does not exist shows "D:\Pics" in the message.
                SharedClass.ObmetoMsgBox(SharedClass.GetStringValue("invalid_folder").Replace("<FOLDER>", lcDir), SharedClass.MessageBoxType.Information, _
                                         SharedClass.GetStringValue("destination"))
            Else
                loMain.Jobs(treLinks.SelectedNode.Name).Destination = txtDestination.Text
            End If
        End If
    End Sub

#End Region ' Destination

#Region " Images List "
    ''' <summary>
    ''' Delete removes the selected photos from both the job and the list, but only while the panel
    ''' is not locked for a download.
    ''' </summary>
    Private Sub lstImages_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstImages.KeyDown
        If e.KeyCode = Keys.Delete And lstImages.SelectedItems.Count > 0 And Not lbLocked Then
            For Each tItem As ListViewItem In lstImages.SelectedItems
                loMain.Jobs(treLinks.SelectedNode.Name).PhotoList.RemoveAt(tItem.Index)
                lstImages.Items.Remove(tItem)
            Next
        End If
    End Sub

#End Region ' Images List

#Region " Title "


    ''' <summary>
    ''' The autocomplete list is rebuilt on every focus from the title history of the job's
    ''' destination, so it follows the selected job. The whole title is selected so typing replaces
    ''' it.
    ''' </summary>
    Private Sub txtTitle_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.GotFocus
        txtTitle.AutoCompleteCustomSource.Clear()
        txtTitle.AutoCompleteCustomSource.AddRange(loMain.Properties.GetHistoryList(loMain.Jobs(treLinks.SelectedNode.Name).Destination).ToArray)
        txtTitle.SelectionStart = 0
        txtTitle.SelectionLength = txtTitle.Text.Length
        loBeforeValues.Title = txtTitle.Text
    End Sub

    Private Sub txtTitle_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtTitle.KeyDown
        If e.Control And e.KeyCode = Keys.V Then
            If My.Computer.Clipboard.GetText.ToLower.StartsWith("http://") Then
                e.SuppressKeyPress = True
                LinksFromCB()
            Else
                e.SuppressKeyPress = True
                txtTitle.Text = My.Computer.Clipboard.GetText
            End If
        End If
    End Sub

    ''' <summary>
    ''' Title edits are accepted only while the job is Ready. The text is normalized as a file name
    ''' and trimmed, then stored as the job name, shown in the top label and added to the history.
    ''' </summary>
    Private Sub txtTitle_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTitle.Validating
        If Not treLinks.SelectedNode Is Nothing Then
            If loMain.Jobs(treLinks.SelectedNode.Name).Status = Job.MIG_Status.Ready Then
                txtTitle.Text = SharedClass.NormalizeFullFileName(txtTitle.Text).Trim
                loMain.Jobs(treLinks.SelectedNode.Name).JobName = txtTitle.Text
                lblTopTilte.Text = txtTitle.Text
                AddTitle(txtTitle.Text)
            End If
        End If
    End Sub

#End Region ' Title

#Region " Path Test "

    ''' <summary>
    ''' The job name and destination joined with a backslash must stay under 225 characters. For
    ''' example, a 200-character name, a backslash and a 30-character folder give 231, so the check
    ''' fails.
    ''' </summary>
    Private Function TestPath() As Boolean
        Dim lcPath As String = String.Format("{0}\{1}", loMain.Jobs(treLinks.SelectedNode.Name).JobName, loMain.Jobs(treLinks.SelectedNode.Name).Destination)
        ' Max path lenght is 256, including NULL, that we don't count. So, let use 255
        ' Subtract 30 for avoing errors 
        If lcPath.Length >= 225 Then
            ' The window is brought back from minimized or hidden before the message, so the
            ' warning is not lost behind a window the user cannot see.
            If Me.Visible Then
                If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
            Else
                Me.Visible = True
                WindowState = FormWindowState.Normal
            End If

            ' Setting TopMost and clearing it again raises the window above the others without
            ' leaving it always on top.
            TopMost = True
            TopMost = False
            SharedClass.ObmetoMsgBox(SharedClass.GetStringValue("filelen"), SharedClass.MessageBoxType.Information)
            Return False
        Else
            Return True
        End If
    End Function

#End Region ' Path test 

#Region " Tag "

    ''' <summary>
    ''' AfterSelect detaches this handler while it fills the box, so this only runs on a user click.
    ''' Unchecking stores Nothing as the tag, and checking copies the current tag text.
    ''' </summary>
    Private Sub chkTag_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTag.CheckedChanged
        UpdateLstAction()

        txtTag.Enabled = chkTag.Checked
        loMain.Jobs(treLinks.SelectedNode.Name).AutoTag = chkTag.Checked
        If chkTag.Checked Then
            loMain.Jobs(treLinks.SelectedNode.Name).Tag = txtTag.Text
            txtTag.Focus()
        Else
            loMain.Jobs(treLinks.SelectedNode.Name).Tag = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The tag at focus is kept in loBeforeValues, as with the other edit boxes.
    ''' </summary>
    Private Sub txtTag_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTag.GotFocus
        loBeforeValues.Tag = txtTag.Text
    End Sub


    Private Sub txtTag_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtTag.KeyDown
        If e.Control And e.KeyCode = Keys.V Then
            If My.Computer.Clipboard.GetText.ToLower.StartsWith("http://") Then
                e.SuppressKeyPress = True
                LinksFromCB()
            Else
                txtTag.Text = My.Computer.Clipboard.GetText
            End If
        End If

    End Sub

    ''' <summary>
    ''' The tag is stored only while tagging is checked, and Nothing is stored otherwise. This keeps
    ''' Job.Tag matching what chkTag_CheckedChanged writes.
    ''' </summary>
    Private Sub txtTag_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTag.Validating
        If Not treLinks.SelectedNode Is Nothing Then
            If chkTag.Checked Then
                loMain.Jobs(treLinks.SelectedNode.Name).Tag = txtTag.Text
            Else
                loMain.Jobs(treLinks.SelectedNode.Name).Tag = Nothing
            End If
        End If
    End Sub


#End Region ' Tag 

#End Region ' textboxes

#Region " Detect "
    ''' <summary>
    ''' The job detects its own title and sets JobName, which is then copied to the box, the top
    ''' label and the history.
    ''' </summary>
    Private Sub btnDetect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetect.Click
        UpdateLstAction()
        loMain.Jobs(treLinks.SelectedNode.Name).DetectTitle()
        txtTitle.Text = loMain.Jobs(treLinks.SelectedNode.Name).JobName
        lblTopTilte.Text = txtTitle.Text
        AddTitle(txtTitle.Text)
    End Sub
#End Region ' Detect 

#Region " Context Menu "

    ''' <summary>
    ''' Each selected row's index is also its PhotoList index. The links are joined one per line
    ''' with a line break after the last one as well.
    ''' </summary>
    Private Sub mnuCopyLnk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopyLnk.Click
        UpdateLstAction()
        If lstImages.SelectedItems.Count > 0 Then
            Dim lcCopied As String = Nothing
            For Each tItem As ListViewItem In lstImages.SelectedItems
                lcCopied &= loMain.Jobs(treLinks.SelectedNode.Name).PhotoList(tItem.Index).Link & vbCrLf
            Next
            My.Computer.Clipboard.SetText(lcCopied)
        End If
    End Sub

    ''' <summary>
    ''' Existing expressions are split on ";", trimmed, and blanks are dropped. Each is written back
    ''' as "expr;" on its own line, followed by the selected links in the same form. For "a; ;b" and
    ''' link L the dialog starts with "a;", "b;", "L;" on three lines.
    ''' </summary>
    Private Sub mnuAddToIgnore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddToIgnore.Click
        UpdateLstAction()
        If lstImages.SelectedItems.Count > 0 Then
            Dim lcCopied As String = Nothing
            If loMain.Properties.IgnoreExpressions <> Nothing Then
                Dim laExpressions() As String = loMain.Properties.IgnoreExpressions.Split(";"c)
                For Each loExp As String In laExpressions
                    If Trim(loExp) <> Nothing Then lcCopied &= Trim(loExp) & ";" & vbCrLf
                Next
            End If

            For Each tItem As ListViewItem In lstImages.SelectedItems
                lcCopied &= loMain.Jobs(treLinks.SelectedNode.Name).PhotoList(tItem.Index).Link & ";" & vbCrLf
            Next
            Using loTextEdit As New frmTextEdit
                loTextEdit.TextEdit = lcCopied
                If loTextEdit.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' Line breaks become spaces, so the edited text "a;" newline "b;" is saved as
                    ' "a; b; ". The split on ";" above trims that spacing away the next time.
                    loMain.Properties.IgnoreExpressions = loTextEdit.TextEdit.Replace(vbCrLf, " ")
                    loMain.Properties.Save()
                End If
            End Using
            ' The shared parent form is set back to this window after the dialog.
            SharedClass.ObmetoParentForm = Me
        End If
    End Sub

#End Region ' conw=text menu 

#Region " Job Label "

    ''' <summary>
    ''' Double-clicking the status opens the job's ignored items when there are any. After OK the
    ''' job applies the choice, and the list and image list are rebuilt from PhotoList, so
    ''' thumbnails loaded before are dropped and only the loading image remains.
    ''' </summary>
    Private Sub lblStatus1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblStatus1.DoubleClick
        If treLinks.SelectedNode Is Nothing Then Exit Sub
        If loMain.Jobs(treLinks.SelectedNode.Name).IgnoreList.Count > 0 Then
            Using loIgnore As New frmIgnored(loMain.Jobs(treLinks.SelectedNode.Name).IgnoreList)
                If loIgnore.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    loMain.Jobs(treLinks.SelectedNode.Name).ControlIgnored()
                    lstImages.Items.Clear()
                    imlLst.Images.Clear()
                    imlLst.Images.Add("loading", My.Resources.LoadThumb_96x96)
                    For lnI As Integer = 0 To loMain.Jobs(treLinks.SelectedNode.Name).PhotoList.Count - 1
                        AddListItem(loMain.Jobs(treLinks.SelectedNode.Name).PhotoList(lnI), lnI)
                    Next
                End If
                SharedClass.ObmetoParentForm = Me
            End Using
        End If
    End Sub


#End Region ' Job Label 

#Region " Add Link "

    ''' <summary>
    ''' Only http or https links are accepted, in any letter case. The box is cleared before AddLink
    ''' so the same link is not added twice.
    ''' </summary>
    Private Sub btnAddLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddLink.Click
        UpdateLstAction()
        If txtLink.Text.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Or txtLink.Text.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
            Dim lcLink As String = txtLink.Text
            txtLink.Text = Nothing
            AddLink(lcLink)
            GoLink()
        End If
    End Sub


    ''' <summary>
    ''' Enter in the link box does the same as the add button.
    ''' </summary>
    Private Sub txtLink_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLink.KeyDown
        If e.KeyCode = Keys.Enter And (txtLink.Text.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Or txtLink.Text.StartsWith("https://", StringComparison.OrdinalIgnoreCase)) Then
            Dim lcLink As String = txtLink.Text
            txtLink.Text = Nothing
            AddLink(lcLink)
            GoLink()

        End If
    End Sub
#End Region ' Add link 

#Region " Grouping "

    ''' <summary>
    ''' A radio change raises CheckedChanged on both the button that was cleared and the one that
    ''' was set. SetGrouping reads the current checks each time, so both calls store the same value.
    ''' </summary>
    Private Sub rdbGroupByNothing_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbGroupByNothing.CheckedChanged
        SetGrouping()
    End Sub

    Private Sub rdbGroupByYear_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbGroupByYear.CheckedChanged
        SetGrouping()
    End Sub

    Private Sub rdbGroupByMonth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbGroupByMonth.CheckedChanged
        SetGrouping()
    End Sub

    Private Sub rdbGroupByDay_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbGroupByDay.CheckedChanged
        SetGrouping()
    End Sub

    ''' <summary>
    ''' The checked radio button becomes the selected job's GroupBy. Nothing is written when no node
    ''' is selected.
    ''' </summary>
    Private Sub SetGrouping()
        UpdateLstAction()
        If Not treLinks.SelectedNode Is Nothing Then
            If rdbGroupByNothing.Checked Then
                loMain.Jobs(treLinks.SelectedNode.Name).GroupBy = CurrentAppSettings.MIG_GroupBy.Nothing
            ElseIf rdbGroupByYear.Checked Then
                loMain.Jobs(treLinks.SelectedNode.Name).GroupBy = CurrentAppSettings.MIG_GroupBy.Year
            ElseIf rdbGroupByMonth.Checked Then
                loMain.Jobs(treLinks.SelectedNode.Name).GroupBy = CurrentAppSettings.MIG_GroupBy.Month
            ElseIf rdbGroupByDay.Checked Then
                loMain.Jobs(treLinks.SelectedNode.Name).GroupBy = CurrentAppSettings.MIG_GroupBy.Day
            End If
        End If
    End Sub


    ''' <summary>
    ''' Any GroupBy value other than year, month or day shows as no grouping. Setting Checked raises
    ''' the radio handlers, which write the same value back into the job.
    ''' </summary>
    Private Sub SetGroupingFromJob()
        If Not treLinks.SelectedNode Is Nothing Then
            Select Case loMain.Jobs(treLinks.SelectedNode.Name).GroupBy
                Case CurrentAppSettings.MIG_GroupBy.Year
                    rdbGroupByYear.Checked = True
                Case CurrentAppSettings.MIG_GroupBy.Month
                    rdbGroupByMonth.Checked = True
                Case CurrentAppSettings.MIG_GroupBy.Day
                    rdbGroupByDay.Checked = True
                Case Else
                    rdbGroupByNothing.Checked = True
            End Select
        End If
    End Sub

#End Region ' Grouping

#Region " Feedback "

    Private Sub btnUpdates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdates.Click
        Feedback()
    End Sub

    ''' <summary>
    ''' When lcPictureShow is blank, the feedback form is opened with the msg48 text, given a line
    ''' break for its {0}. Otherwise it opens without that text. Only an OK result records the
    ''' feedback time.
    ''' </summary>
    Private Sub Feedback()
        UpdateLstAction()
        If lcPictureShow.Trim = "" Then
            If SharedClass.SendFeedback(SharedClass.GetStringValue("MIG_expr"), String.Format(SharedClass.GetStringValue("msg48"), vbCrLf), Me) = Windows.Forms.DialogResult.OK Then
                loMain.Properties.LastFeedback = Now
            End If
        Else
            If SharedClass.SendFeedback(SharedClass.GetStringValue("MIG_expr"), Me) = Windows.Forms.DialogResult.OK Then
                loMain.Properties.LastFeedback = Now
            End If
        End If
        SharedClass.ObmetoParentForm = Me
    End Sub
#End Region ' Feedback 

#Region " Browes "

    ''' <summary>
    ''' A LastFeedback whose year is 1 is the empty Date value, so on first show it is set to now.
    ''' </summary>
    Private Sub frmMain2_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If loMain.Properties.LastFeedback.Year = 1 Then loMain.Properties.LastFeedback = Now
    End Sub

    ''' <summary>
    ''' The browser opens at the current destination. A folder chosen with OK goes straight into the
    ''' job without passing through txtDestination_Validating.
    ''' </summary>
    Private Sub btnDestination_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDestination.Click

        UpdateLstAction()

        Using loFBD As New FolderBrowserDialog
        With loFBD
            .Description = SharedClass.GetStringValue("sel_dest_folder")
            .SelectedPath = txtDestination.Text
            .ShowNewFolderButton = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                txtDestination.Text = .SelectedPath
                loMain.Jobs(treLinks.SelectedNode.Name).Destination = txtDestination.Text
            End If
        End With
        End Using
    End Sub


#End Region ' Browese

#Region " Rename "

    ''' <summary>
    ''' The name at focus is kept in loBeforeValues, as with the other edit boxes.
    ''' </summary>
    Private Sub txtName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.GotFocus
        loBeforeValues.Name = txtName.Text
    End Sub

    Private Sub txtName_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtName.KeyDown
        If e.Control And e.KeyCode = Keys.V Then
            If My.Computer.Clipboard.GetText.ToLower.StartsWith("http://") Then
                e.SuppressKeyPress = True
                LinksFromCB()
            Else
                txtName.Text = My.Computer.Clipboard.GetText
            End If
        End If
    End Sub


    ''' <summary>
    ''' The rename pattern is normalized as a file name before it is stored in the job.
    ''' </summary>
    Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating
        If Not treLinks.SelectedNode Is Nothing Then
            txtName.Text = SharedClass.NormalizeFullFileName(txtName.Text)
            loMain.Jobs(treLinks.SelectedNode.Name).NewName = txtName.Text
        End If
    End Sub

#End Region ' Rename

#Region " Json "

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim loFiling As New Filing
        Dim loJob As New TempJob(loMain.Jobs(0))
        loFiling.SaveFile("C:\Temp\Teste.tmp", loJob)
        loJob = Nothing
        loFiling.LoadFile("C:\Temp\Teste.tmp", loJob)
        Debugger.Break()
    End Sub

#End Region ' JSon

#Region " DnD "

    Private Sub treLinks_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles treLinks.DragDrop
        Dim loString As String = e.Data.GetData("System.String")
        If loString Is Nothing Then Exit Sub
        If e.Data.GetData("System.String").StartsWith("http://", StringComparison.OrdinalIgnoreCase) Or _
                e.Data.GetData("System.String").StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
            AddLink(loString)
            GoLink()
        End If
    End Sub

    ''' <summary>
    ''' Every drag over the tree is offered the Link effect. Filtering happens on drop.
    ''' </summary>
    Private Sub treLinks_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles treLinks.DragEnter
        e.Effect = DragDropEffects.Link
    End Sub

#End Region ' DnD

#Region " Key "

    Private Sub treLinks_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles treLinks.KeyDown

        If e.KeyCode = Keys.Delete Then DeleteJob()
    End Sub

#End Region ' Key

#Region " Web Cookie "
    ''' <summary>
    ''' After each page finishes loading, its cookie string is stored with the page address in the
    ''' shared properties.
    ''' </summary>
    Private Sub web_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles web.DocumentCompleted
        loMain.Properties.Cookies.Add(web.Document.Cookie, web.Url)
    End Sub
#End Region ' Web Cookie

#Region " Web Buttons "


    ''' <summary>
    ''' The back and forward buttons first check that history allows the move.
    ''' </summary>
    Private Sub btnWebBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWebBack.Click
        If web.CanGoBack Then web.GoBack()
    End Sub

    Private Sub btnWebForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWebForward.Click
        If web.CanGoForward Then web.GoForward()
    End Sub

    Private Sub btnWebReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWebReload.Click
        web.Refresh()
    End Sub

    Private Sub btnWebStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWebStop.Click
        web.Stop()
    End Sub

#End Region ' Web Butons 

#Region " ToolBar "

    ''' <summary>
    ''' The viewer shows the first selected photo. It is owned by this window but not modal.
    ''' </summary>
    Private Sub tsbViewImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbViewImg.Click
        UpdateLstAction()
        If lstImages.SelectedItems.Count > 0 Then
            Dim loFormImage As New frmImage(loMain.Jobs(treLinks.SelectedNode.Name).PhotoList(lstImages.SelectedItems(0).Index))
            loFormImage.Show(Me)
            SharedClass.ObmetoParentForm = Me
        End If
    End Sub

    ''' <summary>
    ''' This mirrors mnuMin_Click so the menu item and toolbar button stay in step.
    ''' </summary>
    Private Sub tsbMin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbMin.Click
        UpdateLstAction()
        If tsbMin.Checked Then
            loMain.Jobs(treLinks.SelectedNode.Name).LoadThumbs()
            lstImages.View = View.LargeIcon
        Else
            lstImages.View = View.Details
        End If
        mnuMin.Checked = tsbMin.Checked

    End Sub

    ''' <summary>
    ''' Same as mnuCopyLnk_Click: one link per selected row, each followed by a line break.
    ''' </summary>
    Private Sub tsbCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCopy.Click
        UpdateLstAction()
        If lstImages.SelectedItems.Count > 0 Then
            Dim lcCopied As String = Nothing
            For Each tItem As ListViewItem In lstImages.SelectedItems
                lcCopied &= loMain.Jobs(treLinks.SelectedNode.Name).PhotoList(tItem.Index).Link & vbCrLf
            Next
            My.Computer.Clipboard.SetText(lcCopied)
        End If
    End Sub


#End Region ' ToolBar

#Region " Job Handlers "

    ''' <summary>
    ''' The node shows the job's title and whether its page loaded. The next waiting job starts
    ''' loading, and the loaded one downloads when the settings or the links dialog ask it.
    ''' </summary>
    Private Sub loMain_MainPageLoaded(ByVal tcKey As String, ByVal tcTitle As String, ByVal tbSuccess As Boolean) Handles loMain.MainPageLoaded
        ' The node is looked up by key, and the handler stops if the job's node has been removed.
        ' A selected node is refreshed by calling AfterSelect directly, and that handler does not
        ' use its event argument.
        UpdateLstAction()
        Dim loNode As TreeNode = treLinks.Nodes(tcKey)
        If loNode Is Nothing Then Exit Sub
        Dim loJob As Job = loMain.Jobs(tcKey)

        If loJob.JobName <> Nothing Then loNode.Text = loJob.JobName
        ' A green arrow marks a page that loaded and a warning icon one that failed. The same
        ' image is used whether or not the node is selected.
        loNode.ImageKey = IIf(tbSuccess, "arrow_right_green.png", "warning.png")
        loNode.SelectedImageKey = loNode.ImageKey
        If treLinks.SelectedNode Is loNode Then treLinks_AfterSelect(treLinks, Nothing)

        GoLink()

        ' A download starts only for a page that loaded with photos, and only when either the
        ' saved setting or the links dialog's choice asks for it. It follows the same
        ' start-or-queue rule as Download.
        If tbSuccess And loJob.PhotoList.Count > 0 And (loMain.Properties.StartDownloading Or lbStartDownloading) Then
            If loMain.Jobs.GetDownloading.Count = 0 Then
                llDownloading = True
                loJob.DownloadAllImages(loMain.Properties.DowanloadTIFF)
            Else
                loJob.PutToWait()
                loJob.PhotoList.PutToWait()
            End If
            GetStatus()
        End If
        SetCountersLabel()
    End Sub

    ''' <summary>
    ''' A downloaded photo leaves the job and its row, so a job with no photos left is finished.
    ''' </summary>
    Private Sub loMain_ImageDownloaded(ByVal tnIndex As Integer, ByVal tcKey As String, ByVal tbSuccess As Boolean) Handles loMain.ImageDownloaded
        ' A successful photo is removed at tnIndex from the job, and from the list when the job is
        ' selected, so later indexes shift down. With photos 0 to 4, finishing photo 2 makes the
        ' old photo 3 the new index 2 in both places.
        UpdateLstAction()
        If Not loMain.Jobs.Exists(tcKey) Then Exit Sub
        Dim llSelected As Boolean = treLinks.SelectedNode IsNot Nothing AndAlso treLinks.SelectedNode.Name = tcKey

        If tbSuccess Then
            loMain.Jobs(tcKey).PhotoList.RemoveAt(tnIndex)
            ' The row count is checked because the list may hold fewer rows than the job, for
            ' example right after a rebuild.
            If llSelected And tnIndex < lstImages.Items.Count Then lstImages.Items.RemoveAt(tnIndex)
        End If
        If llSelected Then GetStatus()
        SetCountersLabel()
    End Sub

    ''' <summary>
    ''' Per-photo progress goes into the status column of the matching row, and only when that job
    ''' is shown.
    ''' </summary>
    Private Sub loMain_ImageDownloadStatus(ByVal tnIndex As Integer, ByVal tcKey As String, ByVal tcDescription As String) Handles loMain.ImageDownloadStatus
        If treLinks.SelectedNode IsNot Nothing AndAlso treLinks.SelectedNode.Name = tcKey AndAlso tnIndex < lstImages.Items.Count Then
            lstImages.Items(tnIndex).SubItems(1).Text = tcDescription
        End If
    End Sub

    ''' <summary>
    ''' A job has ended its download: the properties are saved and the next job starts, the next
    ''' node during Download all, else the next job waiting to download.
    ''' </summary>
    Private Sub loMain_JobDownloaded(ByVal tcKey As String) Handles loMain.JobDownloaded, loMain.JobCanceled
        ' The flag is worked out again from the jobs themselves, because a job that ended or was
        ' cancelled may have been the last one running.
        llDownloading = loMain.Jobs.GetDownloading.Count > 0
        GetStatus()
        SetCountersLabel()
        loMain.Properties.Save()

        Dim loNext As Job = Nothing
        ' During Download all the next tree node is selected and started. At the last node the
        ' mode ends. For nodes A, B and C, the end of A starts B, and the end of C clears
        ' lbDownloadAll.
        If lbDownloadAll Then
            Dim loNode As TreeNode = treLinks.Nodes(tcKey)
            If loNode IsNot Nothing AndAlso loNode.NextNode IsNot Nothing Then
                treLinks.SelectedNode = loNode.NextNode
                loNext = loMain.Jobs(loNode.NextNode.Name)
            Else
                lbDownloadAll = False
            End If
        ElseIf Not llDownloading Then
            loNext = loMain.Jobs.NextToDownload
        End If

        If loNext IsNot Nothing Then
            llDownloading = True
            loNext.DownloadAllImages(loMain.Properties.DowanloadTIFF)
            GetStatus()
        End If
    End Sub

    ''' <summary>The screenshot comes from the page's own thread.</summary>
    Private Sub loMain_ScreenshotLoaded(ByVal tcKey As String) Handles loMain.ScreenshotLoaded
        ' When raised off the UI thread, the call is posted back to it with BeginInvoke and the
        ' same handler runs again there. The picture is then set only if this job is selected.
        If InvokeRequired Then
            BeginInvoke(New Action(Of String)(AddressOf loMain_ScreenshotLoaded), tcKey)
        ElseIf treLinks.SelectedNode IsNot Nothing AndAlso treLinks.SelectedNode.Name = tcKey Then
            picShot.Image = loMain.Jobs(tcKey).ScreenShot
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected job. The check boxes are filled without their handlers, which would
    ''' write the panel back into the job.
    ''' </summary>
    Private Sub treLinks_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treLinks.AfterSelect
        ' Nothing happens for a node whose job is gone. The text boxes are filled directly, and
        ' Validating does not run for them here.
        If treLinks.SelectedNode Is Nothing OrElse Not loMain.Jobs.Exists(treLinks.SelectedNode.Name) Then Exit Sub
        Dim loJob As Job = loMain.Jobs(treLinks.SelectedNode.Name)

        RemoveHandler chkTag.CheckedChanged, AddressOf chkTag_CheckedChanged
        RemoveHandler chkNames.CheckedChanged, AddressOf chkNames_CheckedChanged
        txtTitle.Text = loJob.JobName
        lblTopTilte.Text = loJob.JobName
        lnkPage.Text = loJob.MainPage
        picShot.Image = loJob.ScreenShot
        txtDestination.Text = loJob.Destination
        txtTag.Text = loJob.Tag
        chkTag.Checked = loJob.AutoTag
        txtName.Text = loJob.NewName
        chkNames.Checked = loJob.Rename
        AddHandler chkTag.CheckedChanged, AddressOf chkTag_CheckedChanged
        AddHandler chkNames.CheckedChanged, AddressOf chkNames_CheckedChanged
        SetGroupingFromJob()

        ' The list is cleared, then rows are added in PhotoList order. Each row gets its thumbnail
        ' through loMain_ThumbLoaded, so thumbnails already loaded show again at once.
        Clear()
        For lnI As Integer = 0 To loJob.PhotoList.Count - 1
            AddListItem(loJob.PhotoList(lnI), lnI)
            loMain_ThumbLoaded(lnI, loJob.Key)
        Next
        GetStatus()
    End Sub

#End Region ' Job Handlers

#Region " Window Handlers "

    Private Sub btnAddFromClipBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddFromClipBoard.Click
        LinksFromCB()
    End Sub

    ''' <summary>
    ''' Each link of the list dialog becomes a job that takes the dialog's exploratory choice and
    ''' its common name.
    ''' </summary>
    Private Sub btnAddLinks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddLinks.Click
        UpdateLstAction()
        Using loLinks As New frmLinks
            ' The dialog is seeded with the saved start and exploratory settings and the title
            ' history. Each link it returns is trimmed and added.
            For Each lcLink As String In loLinks.GetLinks(Me, loMain.Properties.StartDownloading, loMain.Properties.DoExploratory, loMain.Properties.GetHistoryList())
                ' AddLink returns True only when a job was created. Jobs.Last is then that new
                ' job, and it takes the dialog's exploratory choice and its shared name when one
                ' was given.
                If AddLink(lcLink.Trim) Then
                    loMain.Jobs.Last.DoExploratory = loLinks.DoExploratory
                    If loLinks.SameName <> Nothing Then loMain.Jobs.Last.JobName = loLinks.SameName
                End If
            Next
            ' The dialog's choice is kept for loMain_MainPageLoaded, which starts downloads when
            ' either this flag or the saved setting is set.
            lbStartDownloading = loLinks.StartDownloading
        End Using
        SharedClass.ObmetoParentForm = Me
        GoLink()
    End Sub

    Private Sub btnRemoveLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveLink.Click
        DeleteJob()
    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        UpdateLstAction()
        ' Everything is removed only after a Yes answer.
        If SharedClass.ObmetoMsgBox(SharedClass.GetStringValue("rem_all_q"), SharedClass.MessageBoxType.YesNo) = Windows.Forms.DialogResult.Yes Then
            RemoveAllQuiet()
        End If
    End Sub

    ''' <summary>
    ''' The settings dialog edits a copy of the properties; OK keeps and saves it.
    ''' </summary>
    Private Sub btnSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSettings.Click
        UpdateLstAction()
        ' The dialog works on a clone, so Cancel leaves the current properties untouched. OK swaps
        ' in the edited copy and saves it.
        Using loSettings As New frmSettings(loMain.Properties.Clone)
            If loSettings.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                loMain.Properties = loSettings.Properties
                loMain.Properties.Save()
            End If
        End Using
        SharedClass.ObmetoParentForm = Me
        ' The language of the kept properties, since the dialog's copy sets it while it is edited.
        loMain.Properties.SetLanguage()
        ' Settings are applied after either answer, so the window matches whichever properties
        ' were kept.
        ApplySettings()
    End Sub

    Private Sub mnuViewImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewImage.Click
        tsbViewImg_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Opening the web tab loads the selected job's main page in the browser.
    ''' </summary>
    Private Sub tabWeb_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabWeb.Enter
        If treLinks.SelectedNode IsNot Nothing Then web.Navigate(loMain.Jobs(treLinks.SelectedNode.Name).MainPage)
    End Sub

#End Region ' Window Handlers

End Class
