' Declares the state and controls of a Windows Forms main window, and releases its component
' container on dispose. Field initializers create a Main instance and a BackgroundWorker with
' WithEvents, so handler methods can bind to their events with Handles clauses. The Friend
' WithEvents control fields stay Nothing until InitializeComponent assigns them. The Boolean, Date
' and list fields hold state that the rest of the class shares.
Imports Obmeto.ImageGrabber.Hosts
Imports System.Threading
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------
    ' Internal variables
    '------------------------------------------------------------------------------------------
    Private WithEvents loMain As New Main

    ''' <summary>
    ''' These initializers run inside the constructor before InitializeComponent, so every field
    ''' below already has its value when the controls are being built.
    ''' </summary>
    Private lnTimeOutCount As Integer = 0
    Private lbDownloadAll As Boolean = False
    Private lbLocked As Boolean = False
    ''' <summary>
    ''' Without an initializer this Boolean starts as False, the same value that the flags around it
    ''' set explicitly.
    ''' </summary>
    Private lbMultiple As Boolean
    Private lbStartDownloading As Boolean = False
    Private llDownloading As Boolean = False
    Private loCBLinks As New List(Of String)
    ''' <summary>
    ''' Without an initializer this Date starts at DateTime.MinValue, so any comparison with Now
    ''' will find it in the past until it is assigned.
    ''' </summary>
    Private ldNextResume As Date
    Private loHandle As New WinHandleFile
    Private llClose As Boolean = False
    ''' <summary>
    ''' Now is read once, when the form object is constructed, and it gives local time.
    ''' </summary>
    Private ldLastAction As Date = Now
    Private lcPictureShow As String = ""
    ''' <summary>
    ''' The DoWork handler runs on a thread-pool thread, so it must not touch the form's controls
    ''' directly.
    ''' </summary>
    Private WithEvents loBkwPanels As New System.ComponentModel.BackgroundWorker
    Private llBntDown As Boolean = True

    '-- Custom types
    Private loBeforeValues As New BeforeUpdateValues

    ''' <summary>
    ''' This auto-property is public and defaults to True, so a caller can change it after
    ''' constructing the form and before showing it.
    ''' </summary>
    Public Property LoadVisible As Boolean = True

    ''' <summary>
    ''' InitializeComponent must run before any code reads the control fields, because until then
    ''' they are all Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form still releases its handle and child controls
        ' even if disposing the container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so other managed objects
            ' are left alone, and the check also allows for a container that was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning any of these WithEvents fields to a new control moves every Handles-bound handler
    ''' from the old control to the new one.
    ''' </summary>
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents colUrl As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents imlLst As System.Windows.Forms.ImageList
    Friend WithEvents txtWebpageLink As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents txtTag As System.Windows.Forms.TextBox
    Friend WithEvents chkTag As System.Windows.Forms.CheckBox
    Friend WithEvents btnDetect As System.Windows.Forms.Button
    Friend WithEvents mnuCopyLnk As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddToIgnore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripContainer2 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents tsList As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbViewImg As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbMin As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbIgnore As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSaveCookies As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lnkPage As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTopTilte As System.Windows.Forms.Label
    Friend WithEvents picShot As System.Windows.Forms.PictureBox
    Friend WithEvents mnuBrow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbBrow As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCounters As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can update controls
    ''' without Invoke.
    ''' </summary>
    Friend WithEvents timerCB As System.Windows.Forms.Timer
    Friend WithEvents NFCB As System.Windows.Forms.NotifyIcon
    Friend WithEvents sbtnCB As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents sbtnStats As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents sbtnUpdate As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ctxTray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuShow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPause As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This timer also ticks on the UI thread, so its handler never runs at the same time as other
    ''' UI event handlers.
    ''' </summary>
    Friend WithEvents timerResumeCB As System.Windows.Forms.Timer
    Friend WithEvents mnuClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDownAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuRemFin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnRemFin As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ctxReloadIE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblAutoDown As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnStats2 As System.Windows.Forms.ToolStripButton

End Class
