Imports Obmeto.ImageGrabber

Public Class ImageGrabberTests
    ''' <summary>
    ''' Two anchors, each around a thumbnail: the expected photos are the anchors' hrefs, and the
    ''' title names the job. Friend, so MainWindowTests can serve the same page.
    ''' </summary>
    Friend Const Gallery As String = "<html><head><title>Holiday photos</title></head><body>" &
        "<a href=""/view/beach.jpg""><img src=""/thumbs/beach.jpg""></a>" &
        "<a href=""/view/hills.jpg""><img src=""/thumbs/hills.jpg""></a></body></html>"

    <Fact>
    Public Sub AddedLink_LoadsItsPage_AndListsItsImages()
        Using loServer As New TestWebServer, loWindow As New MainWindow
            loServer.Add("/gallery.html", Gallery)
            loWindow.Form.txtLink.Text = loServer.Root & "gallery.html"
            loWindow.Form.btnAddLink.PerformClick()

            Dim loJob As Job = loWindow.Jobs.Single
            ' The tree node made for the job carries the job's Key as its Name and is selected.
            Assert.Equal(loJob.Key, loWindow.Form.treLinks.SelectedNode.Name)
            Assert.True(Until(Function() loJob.Status = Job.MIG_Status.Ready))
            ' Relative hrefs are resolved against the server root and kept in page order.
            Assert.Equal({loServer.Root & "view/beach.jpg", loServer.Root & "view/hills.jpg"}, loJob.PhotoList.Select(Function(P) P.Link))
            Assert.Equal("Holiday photos", loJob.JobName)
        End Using
    End Sub

    <Fact>
    Public Sub LibraryHostGallery_TakesTheJpgAfterEachThumb_OrTheThumbItself()
        Using loServer As New TestWebServer, loWindow As New MainWindow
            Const lcPnp As String = "http://lcweb2.loc.gov/service/pnp/"
            ' A _150px thumbnail followed by a jpg gives way to it: 1_150px.jpg yields 1v.jpg,
            ' while 2_150px.jpg, with nothing after it, is kept as it is.
            loServer.Add("/pictures/search/", "<html><body><a href=""" & lcPnp & "1_150px.jpg"">a</a> <a href=""" & lcPnp & "1v.jpg"">big</a>" &
                         "<a href=""" & lcPnp & "2_150px.jpg"">b</a></body></html>")
            loServer.UseAsProxy()
            loWindow.Form.txtLink.Text = "http://www.loc.gov/pictures/search/"
            loWindow.Form.btnAddLink.PerformClick()

            Dim loJob As Job = loWindow.Jobs.Single
            Assert.True(Until(Function() loJob.Status = Job.MIG_Status.Ready))
            Assert.Equal({lcPnp & "1v.jpg", lcPnp & "2_150px.jpg"}, loJob.PhotoList.Select(Function(P) P.Link))
        End Using
    End Sub

    <Fact>
    Public Sub Gallery_KeepsHttpsLinks_AndDropsRepeats()
        Using loServer As New TestWebServer, loWindow As New MainWindow
            ' No server answers the https links.
            loServer.Add("/gallery.html", "<html><body><a href=""https://127.0.0.1:1/big.jpg""><img src=""https://127.0.0.1:1/t.jpg""></a>" &
                         "<a href=""/view/beach.jpg""><img src=""/thumbs/beach.jpg""></a><a href=""/view/beach.jpg""><img src=""/thumbs/beach2.jpg""></a></body></html>")
            loWindow.Form.txtLink.Text = loServer.Root & "gallery.html"
            loWindow.Form.btnAddLink.PerformClick()

            Dim loJob As Job = loWindow.Jobs.Single
            Assert.True(Until(Function() loJob.Status = Job.MIG_Status.Ready))
            ' The https link stays although nothing answers it, and the second /view/beach.jpg is
            ' dropped despite its different thumbnail, so repeats are judged by link.
            Assert.Equal({"https://127.0.0.1:1/big.jpg", loServer.Root & "view/beach.jpg"}, loJob.PhotoList.Select(Function(P) P.Link))
        End Using
    End Sub

    <Fact>
    Public Sub SavedName_RenamedWithoutExtension_AndShortenedPastTheLimit()
        Using loServer As New TestWebServer, loWindow As New MainWindow
            MainWindowTests.AddGallery(loServer, loWindow)
            Dim loJob As Job = loWindow.Jobs.Single
            ' Rename is private, so it is called through reflection with a path and the job's key.
            Dim lfRename = Function(tcPath As String) GetType(Main).InvokeMember("Rename", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.InvokeMethod, Nothing, loWindow.Main, {tcPath, loJob.Key})

            Dim lcLong As String = loWindow.Folder & "\" & New String("a"c, 300) & ".jpg"
            ' The 300-character name is cut so the whole path is 255 characters: the folder, a
            ' backslash, then 254 minus the folder's length of 'a's, with the extension lost. A
            ' 40-character folder leaves 214 letters.
            Assert.Equal(loWindow.Folder & "\" & New String("a"c, 254 - loWindow.Folder.Length), lfRename(lcLong))
            loJob.Rename = True
            loJob.NewName = "Trip"
            ' With renaming on, a path without an extension comes back under the job's new name
            ' with .jpg.
            Assert.Equal(loWindow.Folder & "\Trip.jpg", lfRename(loWindow.Folder & "\beach"))
        End Using
    End Sub

    <Fact>
    Public Sub JobList_KeepsAnAssignedJob_AndSavesNoExploratorySearch()
        Using loServer As New TestWebServer, loWindow As New MainWindow
            MainWindowTests.AddGallery(loServer, loWindow)
            Dim loJob As Job = loWindow.Jobs.Single
            loJob.DoExploratory = True
            ' A TempJob made from a job has DoExploratory false even when the job's is true.
            Assert.False(New TempJob(loJob).DoExploratory)

            Dim loOther As New Job(loJob.MainPage, loWindow.Main.Properties)
            ' Assigning under an existing key replaces that job instead of adding one, so the list
            ' still holds a single job.
            loWindow.Jobs(loJob.Key) = loOther
            Assert.Same(loOther, loWindow.Jobs.Single)
        End Using
    End Sub

    <Fact>
    Public Sub Photo_DownloadsFromAStreamOrThumb_AndLooksUpAgainAfterACancel()
        Using loServer As New TestWebServer
            loServer.Add("/view/1", "<html><body><img src=""t.jpg"" alt=""pics/beach.jpg?size=2""></body></html>")
            Using loImage As New Bitmap(4, 4), loStream As New IO.MemoryStream
                loImage.Save(loStream, Imaging.ImageFormat.Jpeg)
                loServer.Pages("/pics/beach.jpg") = loStream.ToArray
            End Using
            Dim loResults As New List(Of Boolean)

            ' An image set from a stream is saved as downloaded.
            Dim loPhoto As New Photo("a", 5, 1) With {.Name = "page.jpg"}
            AddHandler loPhoto.ImageDownloaded, Sub(K, P, S) loResults.Add(S)
            loPhoto.SetImageFromStream(New IO.MemoryStream(loServer.Pages("/pics/beach.jpg")))
            ' A photo whose image came from a stream reports success at once, with no wait.
            loPhoto.DownloadImage()
            Assert.Equal({True}, loResults)

            ' With no final link, the thumbnail is downloaded.
            loPhoto = New Photo("b", 5, 1) With {.Name = "beach.jpg", .Thumbnail = loServer.Root & "pics/beach.jpg"}
            AddHandler loPhoto.ImageDownloaded, Sub(K, P, S) loResults.Add(S)
            ' With no FinalLink, the Thumbnail address is fetched, and the result arrives later
            ' through the event.
            loPhoto.DownloadImage()
            Assert.True(Until(Function() loResults.Count = 2))
            Assert.True(loResults(1))

            ' A lookup started after a cancelled download reports its link, whose query is no extension.
            loPhoto = New Photo("c", 5, 1) With {.Name = "beach.jpg", .Link = loServer.Root & "view/1", .FinalLink = loServer.Root & "pics/beach.jpg"}
            loPhoto.DownloadImage()
            loPhoto.Cancel()
            ' The handler is added after Cancel, so the third result comes from the lookup alone;
            ' loResults is shared, so counts run on across the three photos.
            AddHandler loPhoto.FinalLinkLoaded, Sub(K, S) loResults.Add(S)
            loPhoto.LoadFinalLinkAsync(False)
            Assert.True(Until(Function() loResults.Count = 3))
            Assert.True(loResults(2))
            Assert.Equal("beach.jpg", loPhoto.Name)
        End Using
    End Sub

    <Fact>
    Public Sub LicenceCheck_FailsClosed()
        Using loWindow As New MainWindow
            ' Member calls the window's FormatStat by name; in the test setup it answers False, so
            ' the licence check fails closed.
            Assert.False(loWindow.Member("FormatStat"))
        End Using
    End Sub
End Class
