' Keeps running totals of downloaded images, bytes and jobs, with the time of the last reset. The
' M* attributes label and group the visible counters. BytesDownloaded and LastReset are hidden
' with Browsable(False), and bytes are shown through FormatedBytes instead. Each Add method adds
' its amount and returns the new total. Reset zeroes all three totals and stamps the time.
Imports System.ComponentModel
Imports System.ComponentModel.TypeConverter
Imports Obmeto.CommonLib
<Serializable()> _
Public Class Statistics

    Private mnImagesDownloaded As Long = 0
    Private mnBytesDownloaded As Long = 0
    Private mnDownloadedJobs As Long = 0
    Private mdLastReset As Date = Now

    <MDescription("imgs_downloaded_descr")> _
      <MDisplayName("imgs_downloaded")> _
      <MCategory("counters")> _
      Public ReadOnly Property ImagesDownloaded() As Long
        Get
            Return mnImagesDownloaded
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property BytesDownloaded() As Long
        Get
            Return mnBytesDownloaded
        End Get
    End Property

    <MCategory("counters")> _
     <MDescription("total_bytes_descr")> _
      <MDisplayName("total_bytes")> _
      Public ReadOnly Property FormatedBytes() As String
        Get
            Return GetFormatedBytes()
        End Get
    End Property

    <MDescription("jobs_loaded_descr")> _
     <MCategory("counters")> _
      <MDisplayName("jobs_loaded")> _
      Public ReadOnly Property DownloadedJobs() As Long
        Get
            Return mnDownloadedJobs
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property LastReset() As Date
        Get
            Return mdLastReset
        End Get
    End Property

    Sub New()
        mnBytesDownloaded = 0
        mnDownloadedJobs = 0
        mnImagesDownloaded = 0
        mdLastReset = Now
    End Sub

    Public Function AddImage(ByVal value As Long) As Long
        mnImagesDownloaded += value
        Return mnImagesDownloaded
    End Function

    Public Function AddBytes(ByVal value As Long) As Long
        mnBytesDownloaded += value
        Return mnBytesDownloaded
    End Function

    Public Function AddBytes(ByVal tcFilePath As String) As Long
        ' A missing file adds nothing, and the unchanged total is returned.
        If My.Computer.FileSystem.FileExists(tcFilePath) Then
            mnBytesDownloaded += My.Computer.FileSystem.GetFileInfo(tcFilePath).Length
        End If

        Return mnBytesDownloaded
    End Function

    ''' <summary>
    ''' The Integer amount is widened into the Long total.
    ''' </summary>
    Public Function AddJob(ByVal value As Integer) As Long
        mnDownloadedJobs += value
        Return mnDownloadedJobs
    End Function

    Public Sub Reset()
        mnBytesDownloaded = 0
        mnDownloadedJobs = 0
        mnImagesDownloaded = 0
        mdLastReset = Now
    End Sub

    ''' <summary>
    ''' The unit is picked by powers of 1024. KB and MB round to one decimal and GB to two. For
    ''' example, 1536 gives "1.5 KB" and 5,368,709,120 gives "5 GB". Negative totals fall into the
    ''' first branch and show as bytes.
    ''' </summary>
    Private Function GetFormatedBytes() As String
        Dim lcFormated = "0 bytes"
        Dim lnValue As Double
        If mnBytesDownloaded < 1024 Then
            lcFormated = String.Format("{0} B", mnBytesDownloaded.ToString())

        ElseIf mnBytesDownloaded >= 1024 And mnBytesDownloaded < 1024 ^ 2 Then
            lnValue = Math.Round(mnBytesDownloaded / 1024, 1)
            lcFormated = String.Format("{0} KB", lnValue.ToString())

        ElseIf mnBytesDownloaded >= 1024 ^ 2 And mnBytesDownloaded < 1024 ^ 3 Then
            lnValue = Math.Round(mnBytesDownloaded / 1024 ^ 2, 1)
            lcFormated = String.Format("{0} MB", lnValue.ToString())

        ElseIf mnBytesDownloaded >= 1024 ^ 3 Then
            lnValue = Math.Round(mnBytesDownloaded / 1024 ^ 3, 2)
            lcFormated = String.Format("{0} GB", lnValue.ToString())
        End If

        Return lcFormated
    End Function

End Class
