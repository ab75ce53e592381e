Imports Obmeto.CommonLib
Imports Obmeto.CommonLib.SharedClass

Public Class frmMain

    '----------------------------------------
    '----                                ----
    '----            VARIABLES           ----
    '----                                ----
    '----------------------------------------
#Region " --- VARIABLES --- "

    ''' <summary>
    ''' Settings of the installed application, loaded from the file named by the first command-line
    ''' argument; every later step reads its URLs, names, languages and version list.
    ''' </summary>
    Private loCurrentApp As AppSettings
    ''' <summary>
    ''' Settings read from the downloaded update-info file; only filled once the first download
    ''' succeeds.
    ''' </summary>
    Private loRemoteApp As AppSettings

    ''' <summary>
    ''' A fresh GUID-named file in the temp folder, so each run downloads the update info to its own
    ''' path; it is deleted right after being read.
    ''' </summary>
    Private lcRemoteFileInfo As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & System.Guid.NewGuid.ToString

    ''' <summary>
    ''' Set in Load to Setup.msi in the folder of the settings file; the installer download is saved
    ''' here.
    ''' </summary>
    Private lcRemoteFile As String

    Private loFic As New Filing

    ''' <summary>
    ''' Both downloads go through this one object, so its completion and progress events must tell
    ''' the info phase from the installer phase by llGettingInfo.
    ''' </summary>
    Private WithEvents loHttp As New HTTP

    ''' <summary>
    ''' True while the update-info file is downloading; it turns False when that file is loaded, and
    ''' from then on download events refer to the installer.
    ''' </summary>
    Private llGettingInfo As Boolean = True

    ''' <summary>
    ''' Records whether the updater was started visible; a hidden run only shows the form when an
    ''' update is found or a download fails.
    ''' </summary>
    Private llVisible As Boolean = False

#End Region

    '----------------------------------------
    '----                                ----
    '----             EVENTS             ----
    '----                                ----
    '----------------------------------------
#Region " --- EVENTS --- "

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Loads a few built-in English strings first, so the error boxes below can be shown before
        ' the application's own language list is available.
        SetTempLanguage()

        If My.Application.CommandLineArgs.Count = 0 Then

            ' End stops the process at once, without running the form's Close handling.
            ObmetoMsgBox(GetStringValue("su_not_alone"), MessageBoxType.Error, "mind MX")
            End

        Else

            ' Any exception in this block, including too few arguments or a non-numeric language
            ' index, ends with the invalid-parameters message.
            Try

                '-- Index 0 - App location
                '-- Index 1 - selected language index
                If My.Application.CommandLineArgs(2).ToLower = "hide" Then

                    llVisible = False

                    Me.WindowState = FormWindowState.Minimized
                    Me.Visible = False

                Else

                    llVisible = True

                    Me.WindowState = FormWindowState.Normal
                    Me.Visible = True


                End If

                ' The same fixed GUID string is passed here and when the remote info file is read,
                ' so both files are loaded the same way.
                loFic.LoadFile(My.Application.CommandLineArgs(0), loCurrentApp, "1A428022-CDE5-471B-B41F-151A7D845887")

                '-- This is where we will also store the setup
                '-- First we verify we haven't it already done (this can happen if the user closed it incorrectly
                lcRemoteFile = My.Computer.FileSystem.GetFileInfo(My.Application.CommandLineArgs(0)).Directory.FullName & "\Setup.msi"

                ' Removes any installer left in place by an earlier run before a new one is
                ' downloaded there.
                If My.Computer.FileSystem.FileExists(lcRemoteFile) Then

                    My.Computer.FileSystem.DeleteFile(lcRemoteFile)

                End If

                ' Replaces the temporary language with the entry at the index given by the second
                ' argument, e.g. "1" selects LanguageList(1).
                SelectedLanguage = loCurrentApp.LanguageList(CInt(My.Application.CommandLineArgs(1)))

                SetText(Me)

                If loCurrentApp.UpdateInfo = Nothing Then

                    ObmetoMsgBox(String.Format(GetStringValue("su_not_possible"), loCurrentApp.LongName), MessageBoxType.Warning, "mind MX")
                    End

                End If

            Catch ex As Exception

                ObmetoMsgBox(GetStringValue("su_invalid_args"), MessageBoxType.Error, "mind MX")
                End

            End Try

        End If

        rtf1.Text = String.Format(GetStringValue("su_searching"), loCurrentApp.LongName, vbCrLf)

        loHttp.Timeout = 10
        ' Starts the first of the two downloads; its result arrives in loHttp_DownloadCompleted
        ' with llGettingInfo still True.
        loHttp.DownloadFileAsync(loCurrentApp.UpdateInfo, lcRemoteFileInfo)

    End Sub

#End Region

    '----------------------------------------
    '----                                ----
    '----             METHODS            ----
    '----                                ----
    '----------------------------------------
#Region " --- METHODS --- "

    Private Sub SetTempLanguage()

        Dim loLanguage As New Language(0, "Temp")
        With loLanguage.Strings

            .Add("su_not_alone", "Software updater cannot run as a standalone application.")
            .Add("su_not_possible", "Is not possible to check for updates for {0} at this time.")
            .Add("su_invalid_args", "Invalid parameters were passed.")

        End With

        SelectedLanguage = loLanguage

    End Sub

    Private Sub CheckVersion()

        pgb.Style = ProgressBarStyle.Continuous

        ' Compares the number of version entries, not version numbers: a remote list with 4
        ' entries against a local one with 3 offers the update, and the last remote entry's
        ' description is shown.
        If loRemoteApp.Versions.Count > loCurrentApp.Versions.Count Then

            If Not llVisible Then

                Me.Visible = True
                Me.WindowState = FormWindowState.Normal

            End If

            rtf1.Text = String.Format(GetStringValue("su_new_available"), loCurrentApp.LongName, vbCrLf, loRemoteApp.Versions(loRemoteApp.Versions.Count - 1).Description)
            btnUpdate.Enabled = True

        Else

            ' A hidden run with nothing to install exits silently; a visible run says so and turns
            ' Cancel into Close.
            If llVisible Then

                rtf1.Text = String.Format(GetStringValue("su_no_updates"), loCurrentApp.LongName)
                btnCancel.Text = GetStringValue("close")

            Else

                End

            End If

        End If

    End Sub

#End Region

    '----------------------------------------
    '----                                ----
    '----           HTTP EVENTS          ----
    '----                                ----
    '----------------------------------------
#Region " --- HTTP EVENTS --- "

    Private Sub loHttp_DownloadCompleted(ByVal tbSuccess As Boolean, ByVal tcPath As String) Handles loHttp.DownloadCompleted

        If tbSuccess Then

            If llGettingInfo Then

                ' Cleared before loading, so later events from loHttp are treated as the installer
                ' download.
                llGettingInfo = False
                loFic.LoadFile(lcRemoteFileInfo, loRemoteApp, "1A428022-CDE5-471B-B41F-151A7D845887")
                My.Computer.FileSystem.DeleteFile(lcRemoteFileInfo)

                CheckVersion()

            Else

                rtf1.Text = GetStringValue("su_down_fin")
                pgb.Value = 0

                If ObmetoMsgBox(String.Format(GetStringValue("su_install_q"), vbCrLf, loCurrentApp.LongName), MessageBoxType.Question, GetStringValue("su_upd_now")) = Windows.Forms.DialogResult.Yes Then

                    System.Diagnostics.Process.Start(lcRemoteFile)

                Else

                    ' Keeps the installer by moving it to the desktop, overwriting any file of the
                    ' same name; a ShortName of "ABC" gives SetupABC.msi.
                    My.Computer.FileSystem.MoveFile(lcRemoteFile, My.Computer.FileSystem.SpecialDirectories.Desktop & String.Format("\Setup{0}.msi", loCurrentApp.ShortName), True)
                    ObmetoMsgBox(GetStringValue("su_desktop"), MessageBoxType.Information, "mind MX")

                End If

                Me.Close()

            End If

        Else

            If Not llVisible Then

                Me.Visible = True
                Me.WindowState = FormWindowState.Normal

            End If

            ' A failed info download leaves Update disabled; a failed installer download turns it
            ' back on so the user can retry.
            btnUpdate.Enabled = Not llGettingInfo

            ' With an error object the form stays open and shows it; without one the run ends
            ' after setting the message.
            If loHttp.ErrorOcurred IsNot Nothing Then

                ObmetoMsgBox(loHttp.ErrorOcurred, GetStringValue("su_err"))

            Else

                rtf1.Text = String.Format(GetStringValue("su_not_poss"), loCurrentApp.LongName)
                End

            End If

        End If

    End Sub

    Private Sub loHttp_DownloadStatusUpdated(ByVal tnPercentage As Integer, ByVal tcDescription As String) Handles loHttp.DownloadStatusUpdated

        ' During the info phase only the searching text is refreshed, and the progress bar is left
        ' alone.
        If llGettingInfo Then

            rtf1.Text = String.Format(GetStringValue("su_searching"), loCurrentApp.LongName, vbCrLf)

        Else

            rtf1.Text = String.Format(GetStringValue("su_down"), tnPercentage)
            pgb.Value = tnPercentage

        End If

    End Sub

#End Region

    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        btnUpdate.Enabled = False
        ' Starts the second download, into the Setup.msi path chosen in Load; by now llGettingInfo
        ' is False, so progress and completion take the installer branches.
        loHttp.DownloadFileAsync(loCurrentApp.SetupWebLocation, lcRemoteFile)

        rtf1.Text = GetStringValue("su_down_ini")

    End Sub

    Private Sub rtf1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles rtf1.LinkClicked

        If e.LinkText.Trim.ToLower.StartsWith("http") Or e.LinkText.Trim.ToLower.StartsWith("www.") Then

            Process.Start(e.LinkText.Trim())

        End If

    End Sub

End Class
