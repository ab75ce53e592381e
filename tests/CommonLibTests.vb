Imports System.IO

Public Class CommonLibTests
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so every test gets its own folder under the
    ''' temp path, named from a fresh GUID.
    ''' </summary>
    Private ReadOnly mcDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "obmeto-" & Guid.NewGuid.ToString("N"))).FullName

    <Fact>
    Public Sub Filing_SavesAndLoadsThroughCrypt_AndRefusesAWrongPassword()
        Dim lcFile As String = Path.Combine(mcDir, "lang.msf")
        Dim loFiling As New Filing
        loFiling.SaveFile(lcFile, NewLanguage("hello", "Hello"), "right")
        ' Read as text, the saved file must not give the plain value back, so what SaveFile writes
        ' is not the plain text.
        Assert.NotEqual("Hello", File.ReadAllText(lcFile))

        Dim loLoaded As Object = Nothing
        Assert.True(loFiling.LoadFile(lcFile, loLoaded, "right"))
        ' The key was saved as "hello" but is read as "HELLO", so Language lookups ignore case.
        Assert.Equal("Hello", CType(loLoaded, Language).GetValue("HELLO"))

        ' Dialogs catches the message boxes shown inside its scope; a wrong password must fail
        ' with False and show exactly one box.
        Using loBoxes As New Dialogs
            Assert.False(loFiling.LoadFile(lcFile, loLoaded, "wrong"))
            Assert.Single(loBoxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub Packing_CompressesAndDecompressesAFile()
        Dim lcSource As String = Path.Combine(mcDir, "a.txt")
        ' 500 copies of the 9-character text joined by 499 commas make 4,999 characters of
        ' repeats, which the size check below expects gzip to shrink.
        File.WriteAllText(lcSource, String.Join(",", Enumerable.Repeat("some text", 500)))
        Dim loPacking As New Packing
        Assert.True(loPacking.CompressFile(lcSource, lcSource & ".gz"))
        Assert.True(loPacking.WasCompressed)
        Assert.True(New FileInfo(lcSource & ".gz").Length < New FileInfo(lcSource).Length)
        Assert.True(loPacking.DecompressFile(lcSource & ".gz", lcSource & ".out"))
        Assert.Equal(File.ReadAllText(lcSource), File.ReadAllText(lcSource & ".out"))
    End Sub

    <Fact>
    Public Sub SettingsMX_SavesAndLoads()
        ' A GUID file name keeps this file apart from any other run; the constructor takes a bare
        ' name and FilePath holds the full path.
        Dim loSettings As New SettingsMX("test_" & Guid.NewGuid.ToString("N") & ".xml") With {.UISize = New Size(640, 480), .UIMaximized = True, .FirstLoad = False}
        loSettings.Save()
        Dim loLoaded As SettingsMX = New SettingsMX(Path.GetFileName(loSettings.FilePath)).Load(New SettingsMX)
        Assert.Equal(New Size(640, 480), loLoaded.UISize)
        Assert.True(loLoaded.UIMaximized)
        Assert.False(loLoaded.FirstLoad)
        File.Delete(loSettings.FilePath)
    End Sub

    <Fact>
    Public Sub HTTP_DownloadsBlockingAndAsync_AndReportsAMissingPageAsFailed()
        Using loServer As New TestWebServer, loHttp As New HTTP(HTTP.HTTP_Mode.Silent, 1), loDialogs As New Dialogs
            loServer.Add("/file.bin", "0123456789")
            Dim lcLocal As String = Path.Combine(mcDir, "file.bin")
            ' The blocking call returns its success directly, and Status must be back at Ready
            ' once it ends.
            Assert.True(loHttp.DownloadFile(loServer.Root & "file.bin", lcLocal, False))
            Assert.Equal("0123456789", File.ReadAllText(lcLocal))
            Assert.Equal(HTTP.HTTP_Status.Ready, loHttp.Status)

            Dim loResults As New List(Of Boolean)
            ' Added after the blocking download, so loResults counts only the asynchronous
            ' downloads, one entry per finished call.
            AddHandler loHttp.DownloadCompleted, Sub(tbSuccess, tcPath) loResults.Add(tbSuccess)
            ' Deleting the file first proves the content read below was written by the
            ' asynchronous download.
            File.Delete(lcLocal)
            loHttp.DownloadFileAsync(loServer.Root & "file.bin", lcLocal)
            Assert.True(Until(Function() loResults.Count = 1))
            Assert.True(loResults(0))
            Assert.Equal("0123456789", File.ReadAllText(lcLocal))

            loHttp.DownloadFileAsync(loServer.Root & "missing.bin", Path.Combine(mcDir, "missing.bin"))
            Assert.True(Until(Function() loResults.Count = 2))
            Assert.False(loResults(1))
            ' The unknown path fails on the server, which arrives as False in the event and as a
            ' WebException kept in ErrorOcurred.
            Assert.IsType(Of Net.WebException)(loHttp.ErrorOcurred)

            ' A file that cannot be created fails the download, and its error is kept.
            loHttp.DownloadFileAsync(loServer.Root & "file.bin", Path.Combine(mcDir, "none", "file.bin"))
            Assert.True(Until(Function() loResults.Count = 3))
            Assert.False(loResults(2))
            Assert.IsType(Of DirectoryNotFoundException)(loHttp.ErrorOcurred)

            ' A cancelled download leaves alone a file it never opened.
            loHttp.Cancel()
            ' The cancelled call returns False, and lcLocal keeps the bytes the earlier
            ' asynchronous download left there.
            Assert.False(loHttp.DownloadFile(loServer.Root & "file.bin", lcLocal, False))
            Assert.Equal("0123456789", File.ReadAllText(lcLocal))

            ' Each length asked for frees its connection (two at a time to a new host).
            loHttp.Timeout = 2
            For lnTry As Integer = 1 To 3
                Assert.Equal(10L, loHttp.GetRemoteFileLength(loServer.Root.Replace("127.0.0.1", "localhost") & "file.bin", False))
            Next
            Assert.Equal(HTTP.HTTP_Status.Ready, loHttp.Status)
        End Using
    End Sub

    <Fact>
    Public Sub AppSettings_LatestVersion_AndUpdateAfterARemove()
        Dim loSettings As New AppSettings("MIG")
        ' With no version added, GetLatestVersion gives Nothing rather than failing.
        Assert.Null(loSettings.GetLatestVersion)
        For lnIndex As Integer = 0 To 2
            loSettings.AddVersion(New AppSettingsVersion("MIG", lnIndex) With {.AppChange = lnIndex})
        Next
        loSettings.RemoveVersion(0)
        ' After the remove, version 2 sits at position 1, so the expected {1, 5} shows
        ' UpdateVersion finds its entry by version number, not by its old position.
        loSettings.UpdateVersion(New AppSettingsVersion("MIG", 2) With {.AppChange = 5})
        Assert.Equal({1, 5}, loSettings.Versions.Select(Function(V) V.AppChange))
    End Sub

    <Fact>
    Public Sub SetText_PutsTheSelectedLanguageInTheTaggedTexts()
        SharedClass.SelectedLanguage = NewLanguage("title", "Main window", "ok", "OK", "tip", "A tip")
        ' The stored key is "ok" and the asked one is "Ok": lookups ignore case, and an unknown
        ' key gives "ERROR".
        Assert.Equal("OK", SharedClass.GetStringValue("Ok"))
        Assert.Equal("ERROR", SharedClass.GetStringValue("missing"))

        Using loForm As New Form With {.Tag = "#title"}
            Dim loButton As New Button With {.Tag = "#ok", .Text = "x"}
            ' Its tag has no leading #, so SetText must leave its text alone.
            Dim loState As New Button With {.Tag = "D", .Text = "Download"}
            Dim loStrip As New ToolStrip
            ' Tool strip items are translated from the # keys in their own Text and ToolTipText,
            ' while the dropdown's menu item is reached through its Tag.
            Dim loItem As New ToolStripDropDownButton With {.Text = "#ok", .ToolTipText = "#tip"}
            loItem.DropDownItems.Add(New ToolStripMenuItem With {.Tag = "#title"})
            loStrip.Items.Add(loItem)
            Dim loPanel As New Panel
            loPanel.Controls.Add(loButton)
            loForm.Controls.AddRange(New Control() {loPanel, loState, loStrip})

            SharedClass.SetText(loForm)
            Assert.Equal("Main window", loForm.Text)
            Assert.Equal("OK", loButton.Text)
            Assert.Equal("Download", loState.Text)
            Assert.Equal("OK", loItem.Text)
            Assert.Equal("A tip", loItem.ToolTipText)
            Assert.Equal("Main window", loItem.DropDownItems(0).Text)
        End Using
        ' SelectedLanguage is shared by all tests, so it is cleared here; with no language, every
        ' lookup gives "ERROR".
        SharedClass.SelectedLanguage = Nothing
        Assert.Equal("ERROR", SharedClass.GetStringValue("ok"))
    End Sub

    <Fact>
    Public Sub Crypt2_RoundTripsAndRefusesABadCode()
        For Each lnAlgorithm In {Crypt2.Algorithm.Rijndael, Crypt2.Algorithm.TripleDES}
            ' Crypt2 keeps its algorithm, encoding, key and content in shared members, so each
            ' setting stays in force for later calls.
            Crypt2.EncryptionAlgorithm = lnAlgorithm
            Crypt2.Encoding = If(lnAlgorithm = Crypt2.Algorithm.TripleDES, Crypt2.EncodingType.hex, Crypt2.EncodingType.Base64)
            Crypt2.Key = "key"
            Crypt2.EncryptString("2026-12-15")
            Dim lcCipher As String = Crypt2.Content
            Crypt2.EncryptString("2026-12-15")
            ' Encrypting the same text twice with the same key and algorithm gives the same code.
            Assert.Equal(lcCipher, Crypt2.Content)
            ' DecryptString works on Content in place, reading the code from it and leaving the
            ' plain text there.
            Assert.True(Crypt2.DecryptString())
            Assert.Equal("2026-12-15", Crypt2.Content)

            Crypt2.Content = "not a code"
            Assert.False(Crypt2.DecryptString())
        Next
    End Sub

    <Fact>
    Public Sub SharedClass_TextAndMailRules()
        ' Each entity is decoded only once: "&amp;lt;" becomes "&lt;" and does not go on to become
        ' "<".
        Assert.Equal("&lt; <b> ""x"" 'y'", SharedClass.ReplaceSpecialChars("&amp;lt; &lt;b&gt; &quot;x&quot; &apos;y&apos;"))
        Assert.Null(SharedClass.ReplaceSpecialChars(Nothing))
        ' Each of '/', ':', '\' and '?' becomes '_'; Nothing gives an empty string here, while
        ' ReplaceSpecialChars keeps Nothing as Nothing.
        Assert.Equal("a_b_c_d_", SharedClass.NormalizeFullFileName("a/b:c\d?"))
        Assert.Equal("", SharedClass.NormalizeFullFileName(Nothing))
        Assert.True(SharedClass.ValidateEmail("user@example.org"))
        ' A domain without a dot fails, and Nothing is refused rather than thrown on.
        Assert.False(SharedClass.ValidateEmail("user@example"))
        Assert.False(SharedClass.ValidateEmail(Nothing))
        ' No mail server listens: the failure is answered with False, not thrown.
        Assert.False(SharedClass.SendEmail("subject", "body", "user@example.org"))
    End Sub
End Class
