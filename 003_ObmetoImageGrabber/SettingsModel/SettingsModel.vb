Imports Obmeto.CommonLib

''' <summary>
''' Build step: writes the settings model that the programs copy their AppSettings.msf from (see
''' Main.TestSettings), with the product's names, its versions, the update addresses on the
''' product's site and the language table of English.txt.
''' Usage: SettingsModel English.txt SettingsModel.msf ["description of one more version"]
''' The third argument makes a release file that lists one more version, for the updater.
''' </summary>
Module SettingsModel

    Sub Main(ByVal taArgs As String())
        Dim loSettings As New AppSettings("MIG")
        With loSettings
            .LongName = "mig by Northwind Labs"
            .ShortName = "MIG"
            .Description = "Loads webpages with image links and downloads them into a local directory."
            .Website = "http://www.northwindlabs.example"
            .Company = "Northwind Labs"
            .Copyright = "Copyright Northwind Labs © 2012"
            .UpdateInfo = .Website & "/mig/AppSettings.msf"
            .SetupWebLocation = .Website & "/mig/Setup.msi"
        End With

        Dim loVersion As New AppSettingsVersion("MIG", 0)
        loVersion.VersionDate = CDate("2011-06-06")
        loVersion.Description = "First alpha version"
        loSettings.AddVersion(loVersion)
        If taArgs.Length > 2 Then
            loVersion = New AppSettingsVersion("MIG", 1)
            loVersion.AppChange = 2
            loVersion.Description = taArgs(2)
            loSettings.AddVersion(loVersion)
        End If

        Dim loEnglish As New Language(0, "English")
        For Each lcLine As String In IO.File.ReadAllLines(taArgs(0))
            Dim lnTab As Integer = lcLine.IndexOf(vbTab)
            If lnTab > 0 And Not lcLine.StartsWith("#") Then loEnglish.Strings.Add(lcLine.Substring(0, lnTab), lcLine.Substring(lnTab + 1))
        Next
        loSettings.LanguageList.Add(loEnglish)

        loSettings.SaveToFile(taArgs(1))
    End Sub

End Module
