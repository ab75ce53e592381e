Imports Obmeto.ImageGrabber.Hosts

Public Class HostsTests
    <Fact>
    Public Sub GrabLink_ResolvesAnImagebamPageToItsImage()
        ' UseAsProxy routes requests for other hosts to the local server, so the imagebam address
        ' is served the page registered under its path.
        Using loServer As New TestWebServer, loOthers As New Others
            loServer.Add("/image/abc123", "<html><body><a href='http://images.imagebam.com/ab/cd/photo.jpg'><img src='x.jpg'></a></body></html>")
            loServer.UseAsProxy()
            ' The link taken is the href of the anchor around the image, not the image's own src.
            Assert.Equal("http://images.imagebam.com/ab/cd/photo.jpg", loOthers.GrabLink("http://www.imagebam.com/image/abc123", 10, False))
        End Using
    End Sub

    <Fact>
    Public Sub GrabLink_FindsTheImageOfAnUnknownHostsPage()
        Using loServer As New TestWebServer, loOthers As New Others
            loServer.Add("/view/7", "<html><body><img src=""thumb.jpg"" alt=""pics/big_photo.jpg""></body></html>")
            ' For a host with no parser of its own, the alt path beats the thumbnail src and is
            ' resolved against the page's address.
            Assert.Equal(loServer.Root & "pics/big_photo.jpg", loOthers.GrabLink(loServer.Root & "view/7", 10, False))
        End Using
    End Sub

    <Fact>
    Public Sub HostParsers_PickTheWantedImage()
        ' Of the two images, 42.jpg is both the last one and the one named by id=42 in the page
        ' link.
        Assert.Equal("http://i/42.jpg", CocoImage.GetLastLink("<img src=""http://i/41.jpg""><img src=""http://i/42.jpg"">", "http://www.cocoimage.com/view.php?mode=full&id=42"))
        ' The gallery page link is passed over, and "/./a/pic.jpg" is made absolute under
        ' hqimg.com with the "/." dropped.
        Assert.Equal("http://hqimg.com/a/pic.jpg", HQIMG.GetLastLink("<img src=""/./gallery/page.htm""><img src=""/./a/pic.jpg"">"))
        Assert.Equal("http://i/full/a(1).jpg", Imagebox.GetLastLink("<img src=""http://i/full/a(1).jpg"">", "http://imgbox.com/a(1).jpg"))
        ' The name is the text of the anchor whose href equals the given link, with %20 decoded to
        ' a space.
        Assert.Equal("My photo.jpg", Picasa.GetName("https://picasaweb.google.com/u/Album?authkey=X#5", "<a href=""https://picasaweb.google.com/u/Album?authkey=X#5"">My%20photo.jpg</a>"))
        ' The relative Next link is resolved against the current page's host.
        Assert.Equal("http://www.imdb.com/media/rm1?page=11", IMDB.GetNextPage("<a href=""/media/rm1?page=11"">Next&raquo;</a>", "http://www.imdb.com/media/rm1?page=10"))
        ' A page with no image gives an empty string, not Nothing.
        Assert.Equal("", MoyoPhoto.GetLastLink("<html></html>"))
        ' ParseParentLink is private and shared, so it is called through reflection; here it keeps
        ' only the scheme and host.
        Assert.Equal("https://forum.example/", GetType(Foruns).InvokeMember("ParseParentLink", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, {"https://forum.example/board/viewforum.php?f=2"}))
    End Sub

    <Fact>
    Public Sub Grabbers_FindTheNamedImage_ReportNoImage_AndClearAnOldError()
        Using loServer As New TestWebServer, loImageshack As New Imageshack, loPicasa As New Picasa
            loServer.Add("/img/1", "<html><head><meta charset=""utf-8""><title>No image</title></head></html>")
            ' A page with no image gives Nothing, and Error holds the program's localized no_img
            ' text.
            Assert.Null(loImageshack.GrabLink(loServer.Root & "img/1", 5))
            Assert.Equal(Obmeto.CommonLib.SharedClass.GetStringValue("no_img"), loImageshack.Error)

            loServer.Add("/album", "<link href=""http://lh/x/s800/a.jpg""/>" & vbLf & "<link href=""http://lh/x/s800/b.jpg""/>")
            ' Of the two links, the one ending in the asked name is taken, and its s800 size step
            ' becomes s2048.
            Assert.Equal("http://lh/x/s2048/b.jpg", loPicasa.GrabLink(loServer.Root & "album", "b.jpg", "5"))

            loServer.Add("/photos/1", """label"":""Large"",""url"":""http:\/\/farm\/b.jpg"",""x"":1,")
            Dim loFlickr As New Flickr(5000)
            Dim loResults As New List(Of Tuple(Of String, Boolean))
            AddHandler loFlickr.LinkGrabed, Sub(L, S) loResults.Add(Tuple.Create(L, S))
            ' photos/2 is not served; only the arrival of its event is checked before the served
            ' page is asked for.
            loFlickr.GetLastLinkAsync(loServer.Root & "photos/2")
            Assert.True(Until(Function() loResults.Count = 1))
            loFlickr.GetLastLinkAsync(loServer.Root & "photos/1")
            Assert.True(Until(Function() loResults.Count = 2))
            ' The url after the "Large" label has its escaped slashes turned back into plain ones.
            Assert.Equal(Tuple.Create("http://farm/b.jpg", True), loResults(1))
        End Using
    End Sub

    <Fact>
    Public Sub Zimbio_BrowsesTheAlbumsPages_AndStopsAtAFailedPage()
        Using loServer As New TestWebServer
            loServer.UseAsProxy()
            Dim lcAlbum As String = "<div class=""thumbPics""><a href=""/p/1""><img src=""http://i/1.jpg"" /></a></div>" & vbLf &
                "<a class=""_c"" href=""/x/browse?Page=1"">1</a>" & vbLf & "<a class=""_c"" href=""/x/browse?Page=2"">2</a>" & vbLf & "<a class=""_c"" href=""/x/browse?Page=3"">3</a>"
            For Each llServed As Boolean In {False, True}
                If llServed Then loServer.Add("/x/browse?Page=2", "<div class=""thumbPics""><a href=""/p/2""><img src=""http://i/2.jpg"" /></a></div>")
                Dim loZimbio As New Zimbio(lcAlbum, 5000, "http://www.zimbio.com/x/browse")
                loZimbio.Browse("http://www.zimbio.com/x/browse")
                Assert.True(Until(Function() loZimbio.Status = Zimbio.ZIMBIO_STATUS.Stopped))
                Assert.Equal(If(llServed, {"http://www.zimbio.com/p/1", "http://www.zimbio.com/p/2"}, {}), loZimbio.ListOfLinks.Select(Function(F) F.ImageLink))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub GrabLink_OfAMissingPage_GivesNothingAndItsError()
        Using loServer As New TestWebServer, loOthers As New Others
            Assert.Null(loOthers.GrabLink(loServer.Root & "gone/1", 10, False))
            ' The failed page's status code shows up in Error.
            Assert.Contains("404", loOthers.Error)
        End Using
    End Sub
End Class
