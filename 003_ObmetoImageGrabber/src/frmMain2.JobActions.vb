Imports Obmeto.CommonLib
Imports Obmeto.ImageGrabber.Hosts

Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form

#Region "Members"
    ''' <summary>
    ''' Adds a job for the link unless one already has that page. The job's key names its node, and
    ''' every handler finds the selected job by that name. True when the job was added.
    ''' </summary>
    Private Function AddLink(ByVal tcLink As String) As Boolean
        If loMain.Jobs.ContainsMainPage(tcLink) Then Return False
        Dim loNode As TreeNode = treLinks.Nodes.Add(loMain.Jobs.Add(tcLink), tcLink, "recycle.png", "recycle.png")
        If treLinks.SelectedNode Is Nothing Then treLinks.SelectedNode = loNode
        SetNFText()
        Return True
    End Function

    ''' <summary>
    ''' Starts the jobs that wait to load their page: one loads while no other is loading, the rest
    ''' wait their turn.
    ''' </summary>
    Private Sub GoLink()
        Dim llLoading As Boolean = loMain.Jobs.GetLoadingJobs.Count > 0
        For Each loJob As Job In loMain.Jobs.FindAll(Function(J) J.Status = Job.MIG_Status.Waiting And J.PhotoList.Count = 0)
            If llLoading Then
                loJob.PutToWait()
            Else
                loJob.LoadMainPage()
                llLoading = True
            End If
        Next
        GetStatus()
    End Sub

    ''' <summary>Each http or https line of the clipboard becomes a job.</summary>
    Private Sub LinksFromCB()
        UpdateLstAction()
        For Each lcLine As String In My.Computer.Clipboard.GetText.Split(vbLf)
            lcLine = lcLine.Trim
            If lcLine.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Or lcLine.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                AddLink(lcLine)
            End If
        Next
        GoLink()
    End Sub

    ''' <summary>
    ''' Locks or unlocks the selected job's edit controls. btnDownloadPics stays usable, since
    ''' Download turns it into Cancel.
    ''' </summary>
    Private Sub LockAll(ByVal tlLock As Boolean)
        lbLocked = tlLock
        For Each loControl As Control In New Control() {txtTitle, btnDetect, txtDestination, btnDestination, brpGroup, chkTag, chkNames}
            loControl.Enabled = Not tlLock
        Next
        txtTag.Enabled = Not tlLock And chkTag.Checked
        txtName.Enabled = Not tlLock And chkNames.Checked
    End Sub

    ''' <summary>Shows the selected job's state in the status bar, the download button and the panel.</summary>
    Private Sub GetStatus()
        If treLinks.SelectedNode Is Nothing OrElse Not loMain.Jobs.Exists(treLinks.SelectedNode.Name) Then Exit Sub
        Dim loJob As Job = loMain.Jobs(treLinks.SelectedNode.Name)
        Dim llBusy As Boolean = Not (loJob.Status = Job.MIG_Status.Ready Or loJob.Status = Job.MIG_Status.WithError)

        lblStatus1.Text = loJob.StatusDescription
        Select Case loJob.Status
            Case Job.MIG_Status.Ready
                lblStatus1.Image = My.Resources.check
            Case Job.MIG_Status.WithError
                lblStatus1.Image = My.Resources._error
            Case Job.MIG_Status.Downloading
                lblStatus1.Image = My.Resources.import21
            Case Else
                lblStatus1.Image = My.Resources.refresh
        End Select
        pgb.Value = Math.Max(0, Math.Min(100, CInt(loJob.Percent)))

        ' A job queued for download waits with its photos, and can be canceled too.
        If loJob.Status = Job.MIG_Status.Downloading Or (loJob.Status = Job.MIG_Status.Waiting And loJob.PhotoList.Count > 0) Then
            btnDownloadPics.Tag = "C"
            btnDownloadPics.Image = My.Resources._stop
            btnDownloadPics.Text = SharedClass.GetStringValue("cancel_down")
        Else
            btnDownloadPics.Tag = "D"
            btnDownloadPics.Image = My.Resources.import2
            btnDownloadPics.Text = SharedClass.GetStringValue("down_imgs")
        End If
        btnDownloadPics.Enabled = loJob.PhotoList.Count > 0

        pnlInfo.Enabled = Not llBusy
        LockAll(llBusy)
    End Sub

    Private Sub SetCountersLabel()
        sbtnStats.Text = String.Format(SharedClass.GetStringValue("img_counters"), loMain.Properties.Stats.ImagesDownloaded, loMain.Properties.Stats.FormatedBytes)
    End Sub

    ''' <summary>Removes the jobs that are done (Ready or WithError, no photos left) and their nodes.</summary>
    Private Sub RemoveFinished()
        UpdateLstAction()
        For Each loJob As Job In loMain.Jobs.GetJobsFinished()
            If loJob.Status = Job.MIG_Status.Ready Or loJob.Status = Job.MIG_Status.WithError Then
                treLinks.Nodes.RemoveByKey(loJob.Key)
                loMain.Jobs.Remove(loJob.Key)
            End If
        Next
        If treLinks.Nodes.Count = 0 Then RemoveAllQuiet()
        SetNFText()
    End Sub

    ''' <summary>Removes every job and node without asking, and empties the panel.</summary>
    Private Sub RemoveAllQuiet()
        treLinks.Nodes.Clear()
        loMain.Jobs.Clear()
        Clear()
        txtTitle.Text = Nothing
        lblTopTilte.Text = Nothing
        lnkPage.Text = Nothing
        picShot.Image = My.Resources.Top38
        lblStatus1.Text = SharedClass.GetStringValue("ready")
        lblStatus1.Image = My.Resources.check
        btnDownloadPics.Enabled = False
        LockAll(True)
        SetNFText()
    End Sub

    ''' <summary>Removes the selected job and its node, then selects a neighbour or empties the panel.</summary>
    Private Sub DeleteJob()
        UpdateLstAction()
        If treLinks.SelectedNode Is Nothing Then Exit Sub
        Dim loNode As TreeNode = treLinks.SelectedNode
        Dim loNeighbour As TreeNode = If(loNode.NextNode, loNode.PrevNode)
        If loNeighbour IsNot Nothing Then treLinks.SelectedNode = loNeighbour
        loNode.Remove()
        loMain.Jobs.Remove(loNode.Name)
        If loNeighbour Is Nothing Then RemoveAllQuiet()
        SetNFText()
    End Sub

    ''' <summary>Empties the image list and its thumbnails, keeping the "loading" placeholder.</summary>
    Private Sub Clear()
        lstImages.Items.Clear()
        imlLst.Images.Clear()
        imlLst.Images.Add("loading", My.Resources.LoadThumb_96x96)
        pgb.Value = 0
    End Sub

#End Region

End Class
