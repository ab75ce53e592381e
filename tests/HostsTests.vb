Imports Obmeto.ImageGrabber.Hosts

Public Class HostsTests
    <Fact>
    Public Sub GrabLink_ResolvesAnImagebamPageToItsImage()
        Using loServer As New TestWebServer, loOthers As New Others
            loServer.Add("/image/abc123", "<html><body><a href='http://images.imagebam.com/ab/cd/photo.jpg'><img src='x.jpg'></a></body></html>")
            loServer.UseAsProxy()
            Assert.Equal("http://images.imagebam.com/ab/cd/photo.jpg", loOthers.GrabLink("http://www.imagebam.com/image/abc123", 10, False))
        End Using
    End Sub

    <Fact>
    Public Sub GrabLink_FindsTheImageOfAnUnknownHostsPage()
        Using loServer As New TestWebServer, loOthers As New Others
            loServer.Add("/view/7", "<html><body><img src=""thumb.jpg"" alt=""pics/big_photo.jpg""></body></html>")
            Assert.Equal(loServer.Root & "pics/big_photo.jpg", loOthers.GrabLink(loServer.Root & "view/7", 10, False))
        End Using
    End Sub

    <Fact>
    Public Sub GrabLink_OfAMissingPage_GivesNothingAndItsError()
        Using loServer As New TestWebServer, loOthers As New Others
            Assert.Null(loOthers.GrabLink(loServer.Root & "gone/1", 10, False))
            Assert.Contains("404", loOthers.Error)
        End Using
    End Sub
End Class
