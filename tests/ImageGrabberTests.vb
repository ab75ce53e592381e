Imports Obmeto.ImageGrabber

Public Class ImageGrabberTests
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
            Assert.Equal(loJob.Key, loWindow.Form.treLinks.SelectedNode.Name)
            Assert.True(Until(Function() loJob.Status = Job.MIG_Status.Ready))
            Assert.Equal({loServer.Root & "view/beach.jpg", loServer.Root & "view/hills.jpg"}, loJob.PhotoList.Select(Function(P) P.Link))
            Assert.Equal("Holiday photos", loJob.JobName)
        End Using
    End Sub

    <Fact>
    Public Sub LicenceCheck_FailsClosed()
        Using loWindow As New MainWindow
            Assert.False(loWindow.Member("FormatStat"))
        End Using
    End Sub
End Class
