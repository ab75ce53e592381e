Imports System.IO
Imports Obmeto.CommonLib

''' <summary>
''' The test assembly started as an exe with the updater's arguments: the updater runs here as its
''' own program, with its own command line. Its message boxes are answered with the answer in
''' OBMETO_ANSWER and their texts printed, every new text of its window is printed, and an offered
''' update is taken with its Update button.
''' </summary>
Public Module UpdaterRun
    <STAThread>
    Public Sub Main()
        ' Enum.Parse turns the OBMETO_ANSWER name, such as "No", into the DialogResult that closes
        ' every message box. Echo prints each box's text to standard output, where the parent test
        ' reads it.
        Dim loDialogs As New Dialogs With {.Echo = True, .Answer = [Enum].Parse(GetType(DialogResult), Environment.GetEnvironmentVariable("OBMETO_ANSWER"))}
        Dim lcShown As String = Nothing
        Dim loTimer As New Timer With {.Interval = 100}
        ' Every 100 ms this looks for the updater's window named frmMain and does nothing until
        ' that window is open.
        AddHandler loTimer.Tick, Sub()
                                     Dim loForm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Name = "frmMain")
                                     If loForm Is Nothing Then Exit Sub
                                     Dim lcText As String = Dialogs.Find(loForm, "rtf1").Text
                                     ' Text is printed only when it changes. CR is dropped and LF
                                     ' becomes a space, so each state of the window is one stdout
                                     ' line that a test can match whole.
                                     If lcText <> lcShown Then Console.WriteLine(lcText.Replace(vbCr, "").Replace(vbLf, " "))
                                     lcShown = lcText
                                     Dim loUpdate As Button = Dialogs.Find(loForm, "btnUpdate")
                                     ' Disabling the button after the click keeps later ticks from
                                     ' clicking it again while the update runs.
                                     If loUpdate.Enabled Then loUpdate.PerformClick() : loUpdate.Enabled = False
                                 End Sub
        loTimer.Start()
        ' The updater runs in this AppDomain and on this thread, so both timers see its forms.
        ' Skip(1) drops this exe's own path and passes on only the test's arguments.
        AppDomain.CurrentDomain.ExecuteAssembly(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Obmeto.SoftwareUpdater.exe"), Environment.GetCommandLineArgs.Skip(1).ToArray)
    End Sub
End Module

Public Class UpdaterTests
    ''' <summary>
    ''' Each test gets a fresh temp folder. It serves as the child's HOME, holds the .msf files and
    ''' gets the Desktop folder.
    ''' </summary>
    Private ReadOnly mcDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "obmeto-" & Guid.NewGuid.ToString("N"))).FullName

    ''' <summary>The settings model as the main program copies it, with tnVersions versions.</summary>
    Private Function Settings(ByVal tcName As String, ByVal tnVersions As Integer) As String
        Dim loSettings As Object = Nothing
        Dim loFiling As New Filing
        loFiling.LoadFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SettingsModel.msf"), loSettings, "1A428022-CDE5-471B-B41F-151A7D845887")
        ' With tnVersions = 2 the loop runs once and adds version 1 with AppChange 2. With
        ' tnVersions = 1 it adds nothing.
        For lnIndex As Integer = 1 To tnVersions - 1
            CType(loSettings, AppSettings).AddVersion(New AppSettingsVersion("MIG", lnIndex) With {.AppChange = lnIndex + 1, .Description = "Faster downloads"})
        Next
        CType(loSettings, AppSettings).SaveToFile(Path.Combine(mcDir, tcName))
        Return Path.Combine(mcDir, tcName)
    End Function

    ''' <summary>
    ''' Runs the updater with those arguments, through the product's site served here, until it ends or
    ''' shows tcUntil.
    ''' </summary>
    Private Function RunUpdater(ByVal tcAnswer As String, ByVal tcUntil As String, ByVal toServer As TestWebServer, ParamArray taArgs As String()) As List(Of String)
        ' The test exe is started under mono with each argument wrapped in quotes, so paths stay
        ' single arguments.
        Dim loStart As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ObmetoTests.exe") & """ " & String.Join(" ", taArgs.Select(Function(A) """" & A & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        loStart.EnvironmentVariables("OBMETO_ANSWER") = tcAnswer
        loStart.EnvironmentVariables("HOME") = mcDir
        ' http_proxy sends the child's web requests to the test server, which answers proxy-style
        ' requests by their path.
        If toServer IsNot Nothing Then loStart.EnvironmentVariables("http_proxy") = toServer.Root
        Directory.CreateDirectory(Path.Combine(mcDir, "Desktop"))
        Dim loLines As New List(Of String)
        Using loProcess As Process = Process.Start(loStart)
            ' Output arrives on another thread, hence the lock. A null Data marks the end of the
            ' stream and is skipped.
            AddHandler loProcess.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock loLines : loLines.Add(e.Data) : End SyncLock
            loProcess.BeginOutputReadLine()
            Dim ldEnd As Date = Now.AddSeconds(20)
            ' The wait ends on exit, when tcUntil has been printed, or after 20 seconds. When
            ' tcUntil is Nothing it is never matched, because null lines are never stored.
            Do Until loProcess.WaitForExit(100) OrElse loLines.Contains(tcUntil) OrElse Now > ldEnd
            Loop
            ' A child still running, such as one whose window stays open after showing tcUntil, is
            ' killed.
            If Not loProcess.HasExited Then loProcess.Kill()
        End Using
        Return loLines
    End Function

    <Fact>
    Public Sub NewerVersion_IsOffered_AndUpdateSavesTheSetup()
        Using loServer As New TestWebServer
            ' The served release model has 2 versions against the local model's 1, so an update is
            ' offered.
            loServer.Pages("/mig/AppSettings.msf") = File.ReadAllBytes(Settings("Release.msf", 2))
            loServer.Add("/mig/Setup.msi", "setup bytes")
            Dim loLines = RunUpdater("No", Nothing, loServer, Settings("AppSettings.msf", 1), "0", "visible")

            ' The window text has its line breaks turned into spaces, so the offer and its
            ' description arrive as one line.
            Assert.Contains(loLines, Function(L) L.StartsWith("A new version of mig by Northwind Labs is available.") And L.EndsWith("Faster downloads"))
            Assert.Contains("The setup file was saved on your Desktop.", loLines)
            ' The setup is fetched through the proxy and saved as SetupMIG.msi on the Desktop
            ' under HOME.
            Assert.Equal("setup bytes", File.ReadAllText(Path.Combine(mcDir, "Desktop", "SetupMIG.msi")))
        End Using
    End Sub

    <Fact>
    Public Sub EqualVersions_SayThereAreNoUpdates()
        Using loServer As New TestWebServer
            loServer.Pages("/mig/AppSettings.msf") = File.ReadAllBytes(Settings("Release.msf", 1))
            Dim loLines = RunUpdater("OK", "There are no updates for mig by Northwind Labs.", loServer, Settings("AppSettings.msf", 1), "0", "visible")
            Assert.Contains("There are no updates for mig by Northwind Labs.", loLines)
        End Using
    End Sub

    <Fact>
    Public Sub MissingOrBadArguments_EndWithTheirMessage()
        ' With no arguments, this message is the only line printed.
        Assert.Equal({"Software updater cannot run as a standalone application."}, RunUpdater("OK", Nothing, Nothing))
        Assert.Equal("Invalid parameters were passed.", RunUpdater("OK", Nothing, Nothing, Path.Combine(mcDir, "none.msf"), "0", "visible").Last)
    End Sub
End Class
