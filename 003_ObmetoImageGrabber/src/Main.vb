' Sets up the image downloader's application settings and user properties from disk, owns the job
' list and forwards the job list's events to the host. The constructor works in a fixed order:
' TestSettings may refresh the settings file from a model, then settings and properties are loaded
' or, when their files are missing, saved with defaults, and only then is the job list built from
' the properties. When a job reports a finished image, the handler builds the destination folder,
' picks a name with Rename and GetFilname, and SaveImage moves or re-encodes the temporary file
' there. The other job events are passed straight through.
Imports Obmeto.CommonLib

<Serializable()> _
Public Class Main

#Region " Events "
    ''' <summary>
    ''' Each event mirrors one of the job list's events and is re-raised unchanged by the handlers
    ''' at the end, except ImageDownloaded, which is raised only after the file has been placed and
    ''' only for jobs still in the list.
    ''' </summary>
    Public Event StatusUpdated(ByVal tcKey As String, ByVal tcDescription As String, ByVal tnPercent As Integer)
    Public Event MainPageLoaded(ByVal tcKey As String, ByVal tcTitle As String, ByVal tbSuccess As Boolean)
    Public Event TitleChanged(ByVal tcKey As String, ByVal tcTitle As String)
    Public Event TimeOut(ByVal tcKey As String)
    Public Event ThumbLoaded(ByVal tnIndex As Integer, ByVal tcKey As String)
    Public Event ImageDownloaded(ByVal tnIndex As Integer, ByVal tcKey As String, ByVal tbSuccess As Boolean)
    Public Event ImageDownloadStatus(ByVal tnIndex As Integer, ByVal tcKey As String, ByVal tcDescription As String)
    Public Event JobDownloaded(ByVal tcKey As String)
    Public Event JobCanceled(ByVal tcKey As String)
    Public Event ScreenshotLoaded(ByVal tcKey As String)
#End Region


#Region " Properties "
    ''' <summary>
    ''' Left out when Main is serialized; the constructor and TestSettings use it to read the
    ''' settings files.
    ''' </summary>
    <NonSerialized()> Private loFic As New Obmeto.CommonLib.Filing
    Private moSettings As Obmeto.CommonLib.AppSettings

    ''' <summary>
    ''' This initial instance is replaced in the constructor before the defaults are applied.
    ''' </summary>
    Private moProperties As New CurrentAppSettings

    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive the job list's events; the list is created
    ''' last in the constructor.
    ''' </summary>
    Private WithEvents moJobs As JobList(Of Job)
    Public ReadOnly Property Jobs() As JobList(Of Job)
        Get
            Jobs = moJobs
        End Get
    End Property

    Public Property Settings() As Obmeto.CommonLib.AppSettings
        Get
            Settings = moSettings
        End Get
        Set(ByVal Value As Obmeto.CommonLib.AppSettings)
            moSettings = Value
        End Set
    End Property

    Public Property Properties() As CurrentAppSettings
        Get
            Properties = moProperties
        End Get
        Set(ByVal Value As CurrentAppSettings)
            moProperties = Value
        End Set
    End Property
#End Region

    Public Sub New()
        ' Runs before anything is read from disk, so a settings model copied there is what gets
        ' loaded below.
        TestSettings()

        moSettings = New Obmeto.CommonLib.AppSettings("MIG")

        ' Defaults are assigned first; if the settings file exists LoadFile reads it, using the
        ' same fixed string argument as every other load, otherwise Save writes these defaults
        ' out.
        With moSettings
            .LongName = "mig by Northwind Labs"
            .ShortName = "MIG"

            Dim loVer As New Obmeto.CommonLib.AppSettingsVersion("MIG", 0)
            loVer.AppChange = 1
            loVer.AppCorrection = 0
            loVer.AppVersion = 0
            loVer.VersionDate = CDate("2011-06-06")
            loVer.Description = "First alpha version"

            .Description = "Loads webpages with image links and downloads them into a local directory."
            .AddVersion(loVer)
            .Website = "http://www.northwindlabs.example"

            .Company = "Northwind Labs"
            .Copyright = "Copyright Northwind Labs © 2012"
            If My.Computer.FileSystem.FileExists(.FileName) Then
                loFic.LoadFile(.FileName, moSettings, "1A428022-CDE5-471B-B41F-151A7D845887")
            Else
                .Save()
            End If
        End With

        ' These limits are the values saved when no properties file exists yet.
        moProperties = New CurrentAppSettings
        With moProperties
            .MaxDownloadImages = 5
            .MaxDownloadingJobs = 1
            .MaxLoadingJobs = 5
            .Timeout = 25
            .FilterUnrelated = True
        End With

        If My.Computer.FileSystem.FileExists(moProperties.FileName) Then
            loFic.LoadFile(moProperties.FileName, moProperties, "1A428022-CDE5-471B-B41F-151A7D845887")
            ' Ensures Cookies is never Nothing after a file has been loaded.
            If moProperties.Cookies Is Nothing Then moProperties.Cookies = New CookieJar
        Else
            moProperties.Save()
        End If
        ' Called before the update check, which passes the selected language code.
        moProperties.SetLanguage()

        If moProperties.NeedsToCheckForUpdate Then
            moSettings.CheckForUpdates(True, SharedClass.SelectedLanguage.Code)
            moProperties.LastUpdateCheck = Now
        End If

        ' Built last so the job list receives the loaded properties.
        moJobs = New JobList(Of Job)(moProperties)
    End Sub

    ''' <summary>
    ''' Refreshes AppSettings.msf from SettingsModel.msf in the working directory. The model is
    ''' copied when the current file is missing, or when the model lists more versions than the
    ''' current file. Example: a model with 3 versions overwrites a current file with 2, while equal
    ''' counts keep the current file. With no model file nothing happens.
    ''' </summary>
    Private Sub TestSettings()
        Dim loCurrent As Obmeto.CommonLib.AppSettings
        Dim loModel As Obmeto.CommonLib.AppSettings

        loCurrent = Nothing : loModel = Nothing
        If My.Computer.FileSystem.FileExists("SettingsModel.msf") And My.Computer.FileSystem.FileExists("AppSettings.msf") Then
            loFic.LoadFile("SettingsModel.msf", loModel, "1A428022-CDE5-471B-B41F-151A7D845887")
            loFic.LoadFile("AppSettings.msf", loCurrent, "1A428022-CDE5-471B-B41F-151A7D845887")
            If loModel.Versions.Count > loCurrent.Versions.Count Then
                My.Computer.FileSystem.CopyFile("SettingsModel.msf", "AppSettings.msf", True)
            End If
        ElseIf My.Computer.FileSystem.FileExists("SettingsModel.msf") And Not My.Computer.FileSystem.FileExists("AppSettings.msf") Then
            My.Computer.FileSystem.CopyFile("SettingsModel.msf", "AppSettings.msf", True)
        End If
    End Sub

#Region " Jobs events "
    Private Sub moJobs_Canceled(ByVal tcKey As String) Handles moJobs.Canceled
        RaiseEvent JobCanceled(tcKey)
    End Sub

    ''' <summary>
    ''' Places a finished download under Destination\JobName\[group folder]\photo name. Events for
    ''' keys no longer in the list are dropped. A failed download or a missing temp file skips
    ''' placement, but ImageDownloaded is still raised with the original flag. Exceptions during
    ''' placement are shown in a message box, and the event still follows.
    ''' </summary>
    Private Sub moJobs_ImageDownloaded(ByVal tnIndex As Integer, ByVal tcKey As String, ByVal tcPath As String, ByVal tbSuccess As Boolean) Handles moJobs.ImageDownloaded
        Dim lcDirectory As String

        If moJobs.Exists(tcKey) Then
            If tbSuccess And My.Computer.FileSystem.FileExists(tcPath) Then
                Try
                    lcDirectory = moJobs(tcKey).Destination
                    If Not My.Computer.FileSystem.DirectoryExists(lcDirectory) Then
                        My.Computer.FileSystem.CreateDirectory(lcDirectory)
                    End If
                    ' IIf adds a backslash only when the path lacks one; Nothing concatenates as
                    ' an empty string.
                    lcDirectory &= IIf(lcDirectory.EndsWith("\"), Nothing, "\") & moJobs(tcKey).JobName
                    If Not My.Computer.FileSystem.DirectoryExists(lcDirectory) Then
                        My.Computer.FileSystem.CreateDirectory(lcDirectory)
                    End If

                    ' Grouping uses the current date, not the image's date: Year adds a yyyy
                    ' folder, Month adds yyyy-MM and Day adds yyyy-MM-dd. Any other value leaves
                    ' the file directly in the job folder.
                    Select Case moJobs(tcKey).GroupBy
                        Case CurrentAppSettings.MIG_GroupBy.Year
                            lcDirectory &= IIf(lcDirectory.EndsWith("\"), Nothing, "\") & Now.Year.ToString
                        Case CurrentAppSettings.MIG_GroupBy.Month
                            lcDirectory &= IIf(lcDirectory.EndsWith("\"), Nothing, "\") & Now.Year.ToString & "-" & Format(Now.Month, "00")
                        Case CurrentAppSettings.MIG_GroupBy.Day
                            lcDirectory &= IIf(lcDirectory.EndsWith("\"), Nothing, "\") & Now.Year.ToString & "-" & Format(Now.Month, "00") & "-" & Format(Now.Day, "00")
                    End Select
                    If Not My.Computer.FileSystem.DirectoryExists(lcDirectory) Then
                        My.Computer.FileSystem.CreateDirectory(lcDirectory)
                    End If

                    ' The photo name is normalized before it is joined. Rename may then substitute
                    ' the job's NewName, and GetFilname makes the result unique on disk.
                    lcDirectory &= IIf(SharedClass.NormalizeFullFileName(lcDirectory).EndsWith("\"), Nothing, "\") &
                    SharedClass.NormalizeFullFileName(moJobs(tcKey).PhotoList(tnIndex).Name)

                    lcDirectory = Rename(lcDirectory, tcKey)
                    lcDirectory = GetFilname(lcDirectory, 0)

                    SaveImage(tcKey, tcPath, lcDirectory, moJobs(tcKey).PhotoList(tnIndex).ImageFormat)

                    ' Counted only when placement finishes without an exception.
                    moProperties.Stats.AddImage(1)

                Catch ex As Exception
                    ObmetoMsgBox(ex, My.Application.Info.ProductName & " - Error 0006")
                End Try
            End If
            RaiseEvent ImageDownloaded(tnIndex, tcKey, tbSuccess)
        End If
    End Sub
#Region " Save image "
    ''' <summary>
    ''' Replaces the file name with the job's NewName and keeps the original extension; a name
    ''' ending in "." or with no extension gets ".jpg".
    ''' </summary>
    Private Function Rename(ByVal tcPath As String, ByVal tcKey As String) As String
        Dim lcFileName As String
        Dim lcExtention As String

        Rename = tcPath
        ' lcFileName holds the directory part with its trailing backslash; for "D:\a\b.png" it is
        ' "D:\a\", length 5.
        lcFileName = Left(tcPath, tcPath.LastIndexOf("\") + 1)
        lcExtention = ""
        If moJobs(tcKey).Rename And moJobs(tcKey).NewName <> Nothing Then
            Dim lnExt As Integer = tcPath.LastIndexOf(".")
            ' A last dot before the file-name part, or none at all (-1), means there is no
            ' extension, so "." is used and then turned into ".jpg". For "D:\a\b.png" the dot at 6
            ' is not below 5, so ".png" is kept. For "D:\a.x\b" the dot at 3 is below 7, so the
            ' result gets ".jpg".
            lcExtention = If(lnExt < lcFileName.Length, ".", tcPath.Substring(lnExt, tcPath.Length - lnExt))
            If lcExtention = "." Then lcExtention = ".jpg"
            Rename = lcFileName & moJobs(tcKey).NewName & lcExtention
        End If
        ' Paths over 260 characters are cut in the name part so that directory, name and extension
        ' total 255 characters; the directory itself is never shortened.
        If Rename.Length > 260 Then
            Dim lcUnformated As String = Rename.Substring(lcFileName.Length, Rename.Length - lcFileName.Length - lcExtention.Length)
            Dim lnRecorte As Integer = 255 - lcFileName.Length - lcExtention.Length
            Rename = String.Format("{0}{1}{2}", lcFileName, Left(lcUnformated, lnRecorte), lcExtention)
        End If
    End Function

    ''' <summary>
    ''' Puts the temporary file tcFrom at a unique name derived from tcTo. Without a job Tag, or
    ''' with AutoTag off, the file is simply moved. Otherwise, when the global Autotag is on, JPEG,
    ''' GIF and EXIF images are reopened as a Bitmap, given the job name as property 270 and the tag
    ''' as property 37510, and saved again; other formats are moved. Any exception falls back to a
    ''' move.
    ''' </summary>
    Private Sub SaveImage(ByVal tcKey As String, ByVal tcFrom As String, ByVal tcTo As String, ByVal toFormat As System.Drawing.Imaging.ImageFormat)
        Dim loImg As System.Drawing.Bitmap = Nothing
        Dim lcFN As String = GetFilname(TestExtension(tcTo, toFormat), 0)

        ' Or evaluates both sides; either condition alone is enough to skip tagging.
        If moJobs(tcKey).Tag = Nothing Or Not moJobs(tcKey).AutoTag Then
            My.Computer.FileSystem.MoveFile(tcFrom, lcFN)
            moProperties.Stats.AddBytes(lcFN)
        Else
            Try
                ' ImageFormat.ToString gives names such as "Jpeg", so the comparison is done in
                ' lower case.
                If (toFormat.ToString.ToLower = "jpeg" Or toFormat.ToString.ToLower = "gif" Or toFormat.ToString.ToLower = "exif") And Properties.Autotag Then
                    Dim loEnc As System.Text.Encoding = System.Text.Encoding.Default
                    loImg = New System.Drawing.Bitmap(tcFrom)
                    Dim loPropJobName, loPropTag As System.Drawing.Imaging.PropertyItem
                    loPropJobName = Nothing : loPropTag = Nothing

                    Dim loImgF As New Obmeto.CommonLib.Drawing
                    ' PropertyItems is searched first because GetPropertyItem throws for an id the
                    ' image lacks; when the id is absent, a new item is built instead.
                    Dim aPropertiesTitle = loImg.PropertyItems.Where(Function(P) P.Id = 270).ToList()
                    If aPropertiesTitle.Count > 0 Then
                        ' Retrieving the 270 title
                        loPropJobName = loImg.GetPropertyItem(270)
                        ' The title length counts one more than the job name, while the tag below
                        ' uses the exact length.
                        loPropJobName.Len = moJobs(tcKey).JobName.Length + 1
                        loPropJobName.Value = loEnc.GetBytes(moJobs(tcKey).JobName)
                    Else
                        ' Create "title" property
                        loPropJobName = loImgF.NewImagePropertyItem(270, 2, moJobs(tcKey).JobName.Length + 1, loEnc.GetBytes(moJobs(tcKey).JobName))
                    End If
                    loImg.SetPropertyItem(loPropJobName)

                    Dim aPropertiesTag = loImg.PropertyItems.Where(Function(P) P.Id = 37510).ToList()
                    If aPropertiesTag.Count > 0 Then
                        ' Retrieving the 37510 tag
                        loPropTag = loImg.GetPropertyItem(37510)
                        loPropTag.Len = moJobs(tcKey).Tag.Length
                        loPropTag.Value = loEnc.GetBytes(moJobs(tcKey).Tag)
                    Else
                        ' Create "tag" property
                        loPropTag = loImgF.NewImagePropertyItem(37510, 2, moJobs(tcKey).Tag.Length, loEnc.GetBytes(moJobs(tcKey).Tag))
                    End If
                    loImg.SetPropertyItem(loPropTag)

                    ' The Bitmap keeps tcFrom locked until it is disposed, so disposal comes right
                    ' after saving and before the Finally block deletes the source.
                    loImg.Save(TestExtension(lcFN, toFormat), toFormat)
                    loImg.Dispose()
                    loImg = Nothing
                    moProperties.Stats.AddBytes(lcFN)
                Else
                    My.Computer.FileSystem.MoveFile(tcFrom, lcFN, True)
                End If
            Catch ex As Exception
                ' Disposing first releases the source file so the fallback move can open it.
                If Not loImg Is Nothing Then loImg.Dispose()
                My.Computer.FileSystem.MoveFile(tcFrom, lcFN, True)
            Finally
                If My.Computer.FileSystem.FileExists(tcFrom) Then My.Computer.FileSystem.DeleteFile(tcFrom)
                GC.Collect()

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Appends an extension for toFormat unless the name already ends with the format name, with
    ''' that name once "f" is added (so ".tif" passes for Tiff), or with "jpg". Example: "cat.png"
    ''' with Jpeg becomes "cat.png.Jpeg", while "cat.jpg" stays unchanged. A Nothing format gets
    ''' ".jpg", or just "jpg" after a trailing dot.
    ''' </summary>
    Private Function TestExtension(ByVal tcFilename As String, ByVal toFormat As System.Drawing.Imaging.ImageFormat) As Object
        Dim lcFileName As String = tcFilename
        If toFormat Is Nothing Then
            lcFileName &= String.Format("{0}jpg", IIf(lcFileName.EndsWith("."), String.Empty, "."))
        Else
            If Not lcFileName.ToLower.EndsWith(toFormat.ToString.ToLower) And Not (lcFileName & "f").ToLower.EndsWith(toFormat.ToString.ToLower) Then
                If Not lcFileName.ToLower.EndsWith("jpg") Then lcFileName &= String.Format(".{0}", toFormat.ToString)
            End If
        End If
        Return lcFileName
    End Function

    ''' <summary>
    ''' Returns tcPath if no file exists there, with a trailing dot becoming ".jpg". Otherwise it
    ''' recurses with the next index and inserts "_n" before the extension until a free name is
    ''' found. Example: if "D:\x\cat.png" and "D:\x\cat_1.png" exist, the result is
    ''' "D:\x\cat_2.png". A path with no dot gets ".jpg" only in the numbered forms. The loop ends
    ''' after one pass because every call returns a name.
    ''' </summary>
    Private Function GetFilname(ByVal tcPath As String, ByVal tnIndex As Integer) As String
        Dim lcFN As String = Nothing
        Dim lnExt As Integer = tcPath.LastIndexOf(".")
        Dim lcExt As String = "."
        Dim lcPath As String = tcPath
        If lnExt > 0 Then
            lcExt = tcPath.Substring(lnExt, tcPath.Length - lnExt)
            lcPath = Left(tcPath, lnExt)
        End If

        Dim lcNewFN As String = Nothing

        If lcExt = "." Then
            lcExt = ".jpg"
        End If
        Do While lcFN = Nothing
            If tnIndex > 0 Then
                lcNewFN = lcPath & "_" & tnIndex & lcExt
            Else
                lcNewFN = tcPath & IIf(tcPath.EndsWith("."), "jpg", "")
            End If
            If My.Computer.FileSystem.FileExists(lcNewFN) Then
                lcFN = GetFilname(tcPath, tnIndex + 1)
            Else
                lcFN = lcNewFN
            End If
        Loop

        Return lcFN

    End Function
#End Region

    Private Sub moJobs_ImageDownloadStatus(ByVal tnIndex As Integer, ByVal tcKey As String, ByVal tcDescription As String) Handles moJobs.ImageDownloadStatus
        RaiseEvent ImageDownloadStatus(tnIndex, tcKey, tcDescription)
    End Sub

    Private Sub moJobs_JobDownloaded(ByVal tcKey As String) Handles moJobs.JobDownloaded
        RaiseEvent JobDownloaded(tcKey)
    End Sub

    ''' <summary>
    ''' Only successful page loads are counted as jobs in the statistics.
    ''' </summary>
    Private Sub moJobs_MainPageLoaded(ByVal tcKey As String, ByVal tcTitle As String, ByVal tbSuccess As Boolean) Handles moJobs.MainPageLoaded
        If tbSuccess Then
            moProperties.Stats.AddJob(1)
        End If
        RaiseEvent MainPageLoaded(tcKey, tcTitle, tbSuccess)
    End Sub

    Private Sub moJobs_ScreenshotLoaded(ByVal tcKey As String) Handles moJobs.ScreenshotLoaded
        RaiseEvent ScreenshotLoaded(tcKey)
    End Sub

    Private Sub moJobs_StatusUpdated(ByVal tcKey As String, ByVal tcDescription As String, ByVal tnPercent As Integer) Handles moJobs.StatusUpdated
        RaiseEvent StatusUpdated(tcKey, tcDescription, tnPercent)
    End Sub

    Private Sub moJobs_ThumbLoaded(ByVal tnIndex As Integer, ByVal tcKey As String) Handles moJobs.ThumbLoaded
        RaiseEvent ThumbLoaded(tnIndex, tcKey)
    End Sub

    Private Sub moJobs_TimeOut(ByVal tcKey As String) Handles moJobs.TimeOut
        RaiseEvent TimeOut(tcKey)
    End Sub

    Private Sub moJobs_TitleChanged(ByVal tcKey As String, ByVal tcTitle As String) Handles moJobs.TitleChanged
        RaiseEvent TitleChanged(tcKey, tcTitle)
    End Sub
#End Region
End Class
