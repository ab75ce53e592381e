<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImage))
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.TM = New System.Windows.Forms.Timer(Me.components)
        Me.ctxImg = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.ctxImg.SuspendLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblLoading
        '
        Me.lblLoading.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLoading.BackColor = System.Drawing.Color.Transparent
        Me.lblLoading.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoading.ForeColor = System.Drawing.Color.Black
        Me.lblLoading.Image = Global.Obmeto.ImageGrabber.My.Resources.Resources.warning
        Me.lblLoading.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblLoading.Location = New System.Drawing.Point(9, 245)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(763, 50)
        Me.lblLoading.TabIndex = 1
        Me.lblLoading.Tag = "#loading_img"
        Me.lblLoading.Text = "Loading image..."
        Me.lblLoading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TM
        '
        '
        'ctxImg
        '
        Me.ctxImg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSaveAs})
        Me.ctxImg.Name = "ctxImg"
        Me.ctxImg.Size = New System.Drawing.Size(161, 26)
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Image = Global.Obmeto.ImageGrabber.My.Resources.Resources.save_as
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSaveAs.Size = New System.Drawing.Size(160, 22)
        Me.mnuSaveAs.Text = "#save_as"
        '
        'pic
        '
        Me.pic.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic.BackColor = System.Drawing.Color.Transparent
        Me.pic.ContextMenuStrip = Me.ctxImg
        Me.pic.Location = New System.Drawing.Point(12, 12)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(760, 538)
        Me.pic.TabIndex = 0
        Me.pic.TabStop = False
        Me.pic.Visible = False
        '
        'frmImage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.lblLoading)
        Me.Controls.Add(Me.pic)
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmImage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "#preview_img"
        Me.Text = "Preview image"
        Me.ctxImg.ResumeLayout(False)
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents TM As System.Windows.Forms.Timer
    Friend WithEvents ctxImg As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSaveAs As System.Windows.Forms.ToolStripMenuItem
End Class
