Imports System.IO
Imports Obmeto.ImageGrabber

''' <summary>The main window's jobs, through its own buttons and handlers, against local pages.</summary>
Public Class MainWindowTests

    ''' <summary>
    ''' Serves the gallery, a titled empty page, and a view page per photo whose alt names a 4x4
    ''' JPEG served under that name. Returns the root that links are built from.
    ''' </summary>
    Private Shared Function Serve(ByVal toServer As TestWebServer) As String
        toServer.Add("/gallery.html", ImageGrabberTests.Gallery)
        toServer.Add("/empty.html", "<html><head><title>Nothing here</title></head><body></body></html>")
        For Each lcName As String In {"beach", "hills"}
            ' The src is only a logo; the picture is reached through the alt path.
            toServer.Add("/view/" & lcName & ".jpg", "<html><body><img src=""/logo.gif"" alt=""pics/" & lcName & ".jpg""></body></html>")
            Using loImage As New Bitmap(4, 4), loStream As New MemoryStream
                loImage.Save(loStream, Imaging.ImageFormat.Jpeg)
                toServer.Pages("/pics/" & lcName & ".jpg") = loStream.ToArray
            End Using
        Next
        Return toServer.Root
    End Function

    ''' <summary>
    ''' The count is required as well as Ready, because All is true for an empty list and would pass
    ''' before any job exists.
    ''' </summary>
    Private Shared Function Loaded(ByVal toWindow As MainWindow, ByVal tnCount As Integer) As Boolean
        Return Until(Function() toWindow.Jobs.Count = tnCount AndAlso toWindow.Jobs.All(Function(J) J.Status = Job.MIG_Status.Ready))
    End Function

    Friend Shared Sub AddGallery(ByVal toServer As TestWebServer, ByVal toWindow As MainWindow)
        toWindow.Form.txtLink.Text = Serve(toServer) & "gallery.html"
        toWindow.Form.btnAddLink.PerformClick()
        ' The assert is here, so a caller whose gallery never loads stops at this point.
        Assert.True(Loaded(toWindow, 1))
    End Sub

    <Fact>
    Public Sub ListDialog_AddsItsLinksWithTheirCommonName()
        Using loServer As New TestWebServer, loWindow As New MainWindow, loDialogs As New Dialogs
            Dim lcRoot As String = Serve(loServer)
            ' Of the three lines, the one that is not a link is dropped, leaving two jobs.
            My.Computer.Clipboard.SetText(lcRoot & "gallery.html" & vbCrLf & "not a link" & vbCrLf & lcRoot & "empty.html")
            ' Dialogs runs OnDialog on each dialog shown; here it fills the common name and clicks
            ' Add.
            loDialogs.OnDialog = Sub(F)
                                     Dialogs.Find(F, "txtSameName").Text = "Trip"
                                     CType(Dialogs.Find(F, "btnAdd"), Button).PerformClick()
                                 End Sub
            loWindow.Form.btnAddLinks.PerformClick()

            Assert.True(Loaded(loWindow, 2))
            ' Both jobs take the common name instead of their page titles.
            Assert.Equal({"Trip", "Trip"}, loWindow.Jobs.Select(Function(J) J.JobName))
            Assert.Equal(2, loWindow.Jobs.First.PhotoList.Count)
            Assert.Equal("Trip", loWindow.Form.treLinks.Nodes(0).Text)
            Assert.Equal(2, loWindow.Form.lstImages.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ClipboardButton_AddsEachLinkOnce()
        Using loServer As New TestWebServer, loWindow As New MainWindow
            Dim lcRoot As String = Serve(loServer)
            ' The gallery line appears twice, separated by LF only, and is added once.
            My.Computer.Clipboard.SetText(lcRoot & "gallery.html" & vbLf & lcRoot & "gallery.html" & vbLf & lcRoot & "empty.html")
            loWindow.Form.btnAddFromClipBoard.PerformClick()

            Assert.True(Loaded(loWindow, 2))
            ' Nodes are named from the page titles, in clipboard order.
            Assert.Equal({"Holiday photos", "Nothing here"}, loWindow.Form.treLinks.Nodes.Cast(Of TreeNode).Select(Function(N) N.Text))
        End Using
    End Sub

    <Fact>
    Public Sub ListDialogStartDownloading_SavesEachImageUnderDestinationJobNameAndGroup_AndEmptiesTheJob()
        Using loServer As New TestWebServer, loWindow As New MainWindow, loDialogs As New Dialogs
            My.Computer.Clipboard.SetText(Serve(loServer) & "gallery.html")
            ' Grouping by year puts the files under the destination, then the job name, then the
            ' current year.
            loWindow.Main.Properties.GroupBy = CurrentAppSettings.MIG_GroupBy.Year
            Dim lcGroup As String = Path.Combine(loWindow.Folder, "Holiday photos", Now.Year.ToString)
            ' A name already taken gets a number.
            File.WriteAllText(Path.Combine(Directory.CreateDirectory(lcGroup).FullName, "hills.jpg"), "older")
            loDialogs.OnDialog = Sub(F)
                                     CType(Dialogs.Find(F, "chkStart"), CheckBox).Checked = True
                                     CType(Dialogs.Find(F, "btnAdd"), Button).PerformClick()
                                 End Sub
            loWindow.Form.btnAddLinks.PerformClick()

            ' Waits until the second image is on disk under its numbered name, the job's photo
            ' list is emptied and the job is back at Ready.
            Assert.True(Until(Function() File.Exists(Path.Combine(lcGroup, "hills_1.jpg")) AndAlso loWindow.Jobs.Single.PhotoList.Count = 0 And loWindow.Jobs.Single.Status = Job.MIG_Status.Ready))
            ' beach.jpg had no clash and keeps its name; each saved file holds the exact bytes
            ' served.
            Assert.Equal(loServer.Pages("/pics/beach.jpg"), File.ReadAllBytes(Path.Combine(lcGroup, "beach.jpg")))
            Assert.Equal(loServer.Pages("/pics/hills.jpg"), File.ReadAllBytes(Path.Combine(lcGroup, "hills_1.jpg")))
            Assert.Equal(0, loWindow.Form.lstImages.Items.Count)
            ' The button's Tag is "D" while idle and "C" while downloading, as the next test
            ' shows.
            Assert.Equal("D", loWindow.Form.btnDownloadPics.Tag)
            ' Both images count in the stats, including the renamed one.
            Assert.Equal(2L, loWindow.Main.Properties.Stats.ImagesDownloaded)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadButton_StartsTheJobWithTheScreensValues_ThenTheLicenceCheckClosesTheWindow()
        ' OnDialog closes every dialog as it opens, so none blocks the test.
        Using loServer As New TestWebServer, loWindow As New MainWindow, loDialogs As New Dialogs With {.OnDialog = Sub(F) F.Close()}
            AddGallery(loServer, loWindow)
            loWindow.Form.txtTitle.Text = "Trip"
            ' The title and destination typed on screen become the job's name and folder when
            ' Download is pressed.
            loWindow.Form.txtDestination.Text = loWindow.Folder

            loWindow.Form.btnDownloadPics.PerformButtonClick()
            Assert.Equal("Trip", loWindow.Jobs.Single.JobName)
            ' The status is already Downloading when the click returns, with no wait.
            Assert.Equal(Job.MIG_Status.Downloading, loWindow.Jobs.Single.Status)
            Assert.Equal("C", loWindow.Form.btnDownloadPics.Tag)
            ' The Download button runs the licence check again, and it fails closed.
            Assert.True(Until(Function() loWindow.Form.IsDisposed))
            Assert.Equal("This copy is not registered.", loDialogs.Texts.First)
        End Using
    End Sub

    <Fact>
    Public Sub ViewImage_OpensThePreviewWithThePicture()
        Using loServer As New TestWebServer, loWindow As New MainWindow
            AddGallery(loServer, loWindow)
            ' Mono selects items only in a list that has its handle.
            Assert.NotEqual(IntPtr.Zero, loWindow.Form.lstImages.Handle)
            loWindow.Form.lstImages.Items(1).Selected = True

            ' Item 1 is the hills photo; the preview gets its picture only after a wait.
            loWindow.Form.tsbViewImg.PerformClick()
            Dim loPreview As frmImage = Application.OpenForms.OfType(Of frmImage).Single
            Assert.True(Until(Function() loPreview.pic.Image IsNot Nothing))
            Assert.Equal(New Size(4, 4), loPreview.pic.Image.Size)
            loPreview.Close()
            ' Opening and closing the preview records no error in the window.
            Assert.Empty(loWindow.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub MissingPage_KeepsItsLinkWithAWarning()
        Using loServer As New TestWebServer, loWindow As New MainWindow
            loWindow.Form.txtLink.Text = loServer.Root & "missing.html"
            loWindow.Form.btnAddLink.PerformClick()

            Dim loNode As TreeNode = loWindow.Form.treLinks.Nodes(0)
            Assert.True(Until(Function() loNode.ImageKey = "warning.png"))
            ' With no page title, the node keeps the link itself as its text and gets the warning
            ' image.
            Assert.Equal(loServer.Root & "missing.html", loNode.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Start_WithNoJob_ClosesAtTheLicenceCheckWithoutAnError()
        Using loWindow As New MainWindow, loDialogs As New Dialogs With {.OnDialog = Sub(F) F.Close()}
            ' Showing the form runs the startup licence check, which closes the window even with
            ' no job loaded.
            loWindow.Form.Show()
            Assert.True(Until(Function() loWindow.Form.IsDisposed))
            Assert.Empty(loWindow.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveLinkFinishedAndAll()
        Using loServer As New TestWebServer, loWindow As New MainWindow, loDialogs As New Dialogs With {.Answer = DialogResult.Yes}
            Dim lcRoot As String = Serve(loServer)
            loServer.Add("/other.html", ImageGrabberTests.Gallery.Replace("Holiday", "Other"))
            My.Computer.Clipboard.SetText(String.Join(vbLf, lcRoot & "gallery.html", lcRoot & "empty.html", lcRoot & "other.html"))
            loWindow.Form.btnAddFromClipBoard.PerformClick()
            Assert.True(Loaded(loWindow, 3))

            ' Removes the gallery job, and the selection moves to the next node, Nothing here.
            loWindow.Form.btnRemoveLink.PerformClick()
            Assert.Equal({"Nothing here", "Other photos"}, loWindow.Jobs.Select(Function(J) J.JobName))
            Assert.Equal("Nothing here", loWindow.Form.treLinks.SelectedNode.Text)

            ' The job of the empty page, which has no photos, is removed as finished; Other
            ' photos, still holding two, stays.
            loWindow.Form.btnRemFin.PerformClick()
            Assert.Equal({"Other photos"}, loWindow.Jobs.Select(Function(J) J.JobName))
            Assert.Equal(1, loWindow.Form.treLinks.Nodes.Count)

            loWindow.Form.btnRemoveAll.PerformClick()
            ' Removing all asks once, and the Yes answer clears both the jobs and the tree.
            Assert.Single(loDialogs.Texts)
            Assert.Empty(loWindow.Jobs)
            Assert.Equal(0, loWindow.Form.treLinks.Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Reload_LoadsThePageAgain()
        Using loServer As New TestWebServer, loWindow As New MainWindow
            AddGallery(loServer, loWindow)
            ' The gallery page is replaced after it loaded, so only a second fetch can see
            ' sea.jpg.
            loServer.Add("/gallery.html", "<html><body><a href=""/view/sea.jpg""><img src=""/thumbs/sea.jpg""></a></body></html>")

            loWindow.Form.ctxReloadLnk.PerformClick()
            ' Waits for the list view too, so the screen as well as the job shows the single new
            ' photo.
            Assert.True(Until(Function() loWindow.Jobs.Single.Status = Job.MIG_Status.Ready And loWindow.Form.lstImages.Items.Count = 1))
            Assert.Equal(loServer.Root & "view/sea.jpg", loWindow.Jobs.Single.PhotoList(0).Link)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsDialog_OkSavesAChangedValue_CancelDropsIt()
        Using loWindow As New MainWindow, loDialogs As New Dialogs
            loDialogs.OnDialog = Sub(F)
                                     ' The dialog's grid holds the settings object; the edit is
                                     ' made there, and setting DialogResult closes the modal
                                     ' dialog.
                                     CType(F.Controls.OfType(Of PropertyGrid).Single.SelectedObject, CurrentAppSettings).Timeout = 40
                                     F.DialogResult = DialogResult.OK
                                 End Sub
            loWindow.Form.btnSettings.PerformClick()
            Assert.Equal(40, loWindow.Main.Properties.Timeout)
            Dim loSaved As Object = Nothing
            ' OK also writes the settings to their file, which loads again with the program's
            ' password.
            Assert.True(New Obmeto.CommonLib.Filing().LoadFile(loWindow.Main.Properties.FileName, loSaved, "1A428022-CDE5-471B-B41F-151A7D845887"))
            Assert.Equal(40, CType(loSaved, CurrentAppSettings).Timeout)

            loDialogs.OnDialog = Sub(F)
                                     CType(F.Controls.OfType(Of PropertyGrid).Single.SelectedObject, CurrentAppSettings).Timeout = 50
                                     F.DialogResult = DialogResult.Cancel
                                 End Sub
            loWindow.Form.btnSettings.PerformClick()
            ' The edit made to the grid's object under Cancel does not reach Main.Properties,
            ' which keeps 40.
            Assert.Equal(40, loWindow.Main.Properties.Timeout)
        End Using
    End Sub

    <Fact>
    Public Sub CtrlV_PutsPlainTextInTitleAndDestinationOnce()
        Using loWindow As New MainWindow
            My.Computer.Clipboard.SetText("Trip")
            For Each lcBox As String In {"txtTitle", "txtDestination"}
                Dim loKey As New KeyEventArgs(Keys.Control Or Keys.V)
                ' The KeyDown handler is private, so it is called by name with the form as sender.
                loWindow.Member(lcBox & "_KeyDown", loWindow.Form, loKey)
                ' Suppressing the key press keeps the box from pasting the text a second time.
                Assert.True(loKey.SuppressKeyPress)
                Assert.Equal("Trip", CType(loWindow.Member(lcBox), Control).Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Feedback_ReachesTheMailSink()
        Using loSink As New TestMailSink, loWindow As New MainWindow, loDialogs As New Dialogs
            loDialogs.OnDialog = Sub(F)
                                     Dialogs.Find(F, "txtFeedback").Text = "Works well"
                                     Dialogs.Find(F, "txtFrom").Text = "user@example.org"
                                     CType(Dialogs.Find(F, "btnSend"), Button).PerformClick()
                                 End Sub
            ' The Updates button leads to the feedback dialog, which is filled and sent here.
            loWindow.Form.btnUpdates.PerformClick()

            Assert.Equal("Thank you for your feedback!", loDialogs.Texts.Single)
            ' The mail sink received exactly one message, carrying the body, the sender and the
            ' program's support address.
            Dim lcMail As String = loSink.Messages.Single
            Assert.Contains("Works well", lcMail)
            Assert.Contains("user@example.org", lcMail)
            Assert.Contains("support@northwindlabs.example", lcMail)
        End Using
    End Sub
End Class
