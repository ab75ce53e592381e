Partial Class frmMain2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These fields are declared WithEvents, so any method in the class that names one of them in a
    ''' Handles clause is wired to that control's events automatically. Assigning a new control to a
    ''' field moves those handlers to the new instance. Friend access lets other code in the same
    ''' assembly reach each control directly.
    ''' </summary>
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents toolMain As System.Windows.Forms.ToolStrip
    Friend WithEvents btnAddLink As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRemoveLink As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRemoveAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnAddLinks As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAddFromClipBoard As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents treLinks As System.Windows.Forms.TreeView
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabLnks As System.Windows.Forms.TabPage
    Friend WithEvents txtLink As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnUpdates As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A ToolStripSplitButton raises ButtonClick for its main face and keeps a separate
    ''' DropDownItems collection, so the button and its menu can act as two different actions.
    ''' </summary>
    Friend WithEvents btnDownloadPics As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents btnDownladAll As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' An ImageList supplies images by index or key, and a TreeView shows node images only while
    ''' its ImageList property refers to such a list.
    ''' </summary>
    Friend WithEvents imlTre As System.Windows.Forms.ImageList
    Friend WithEvents tabWeb As System.Windows.Forms.TabPage
    Friend WithEvents toolWeb As System.Windows.Forms.ToolStrip
    Friend WithEvents btnWebBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnWebForward As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnWebReload As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnWebStop As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' WebBrowser raises navigation events such as Navigating and DocumentCompleted, and offers
    ''' GoBack, GoForward, Refresh and Stop methods.
    ''' </summary>
    Friend WithEvents web As System.Windows.Forms.WebBrowser
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents brpGroup As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' RadioButtons with the same parent container uncheck each other, so only one option per
    ''' container stays checked.
    ''' </summary>
    Friend WithEvents rdbGroupByDay As System.Windows.Forms.RadioButton
    Friend WithEvents rdbGroupByMonth As System.Windows.Forms.RadioButton
    Friend WithEvents rdbGroupByYear As System.Windows.Forms.RadioButton
    Friend WithEvents rdbGroupByNothing As System.Windows.Forms.RadioButton
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents chkNames As System.Windows.Forms.CheckBox
    Friend WithEvents btnDestination As System.Windows.Forms.Button
    Friend WithEvents txtDestination As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' A ContextMenuStrip appears only when it is assigned to a control's ContextMenuStrip property
    ''' or shown explicitly.
    ''' </summary>
    Friend WithEvents ctxTre As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctxReloadLnk As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxGrd As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuViewImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents status As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' Setting Value outside the range from Minimum to Maximum throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents pgb As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblStatus1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lstImages As System.Windows.Forms.ListView
    ''' <summary>
    ''' A ListView displays ColumnHeader captions only when its View is set to Details.
    ''' </summary>
    Friend WithEvents colFilename As System.Windows.Forms.ColumnHeader

End Class
