<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLinks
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLinks))
		Me.txtLinks = New System.Windows.Forms.TextBox
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnAdd = New System.Windows.Forms.Button
		Me.chkStart = New System.Windows.Forms.CheckBox
		Me.grpOpts = New System.Windows.Forms.GroupBox
		Me.chkExplSearch = New System.Windows.Forms.CheckBox
		Me.txtSameName = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.grpOpts.SuspendLayout()
		Me.SuspendLayout()
		'
		'txtLinks
		'
		Me.txtLinks.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtLinks.Location = New System.Drawing.Point(12, 131)
		Me.txtLinks.Multiline = True
		Me.txtLinks.Name = "txtLinks"
		Me.txtLinks.Size = New System.Drawing.Size(361, 109)
		Me.txtLinks.TabIndex = 0
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(298, 246)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCancel.TabIndex = 1
		Me.btnCancel.Tag = "#cancel"
		Me.btnCancel.Text = "&Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'btnAdd
		'
		Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnAdd.Location = New System.Drawing.Point(201, 246)
		Me.btnAdd.Name = "btnAdd"
		Me.btnAdd.Size = New System.Drawing.Size(91, 23)
		Me.btnAdd.TabIndex = 2
		Me.btnAdd.Tag = "#add"
		Me.btnAdd.Text = "&Add"
		Me.btnAdd.UseVisualStyleBackColor = True
		'
		'chkStart
		'
		Me.chkStart.AutoSize = True
		Me.chkStart.Location = New System.Drawing.Point(6, 87)
		Me.chkStart.Name = "chkStart"
		Me.chkStart.Size = New System.Drawing.Size(167, 17)
		Me.chkStart.TabIndex = 5
		Me.chkStart.Tag = "#down_now"
		Me.chkStart.Text = "Immediately start downloading"
		Me.chkStart.UseVisualStyleBackColor = True
		'
		'grpOpts
		'
		Me.grpOpts.Controls.Add(Me.chkExplSearch)
		Me.grpOpts.Controls.Add(Me.txtSameName)
		Me.grpOpts.Controls.Add(Me.chkStart)
		Me.grpOpts.Controls.Add(Me.Label1)
		Me.grpOpts.Location = New System.Drawing.Point(12, 12)
		Me.grpOpts.Name = "grpOpts"
		Me.grpOpts.Size = New System.Drawing.Size(361, 113)
		Me.grpOpts.TabIndex = 4
		Me.grpOpts.TabStop = False
		Me.grpOpts.Tag = "#opts"
		Me.grpOpts.Text = "Options"
		'
		'chkExplSearch
		'
		Me.chkExplSearch.AutoSize = True
		Me.chkExplSearch.Location = New System.Drawing.Point(6, 64)
		Me.chkExplSearch.Name = "chkExplSearch"
		Me.chkExplSearch.Size = New System.Drawing.Size(129, 17)
		Me.chkExplSearch.TabIndex = 4
		Me.chkExplSearch.Tag = "#explore_search"
		Me.chkExplSearch.Text = "Do exploratory search"
		Me.chkExplSearch.UseVisualStyleBackColor = True
		'
		'txtSameName
		'
		Me.txtSameName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
		Me.txtSameName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
		Me.txtSameName.Location = New System.Drawing.Point(9, 38)
		Me.txtSameName.Name = "txtSameName"
		Me.txtSameName.Size = New System.Drawing.Size(346, 20)
		Me.txtSameName.TabIndex = 3
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(6, 22)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(81, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Tag = "#title_all"
		Me.Label1.Text = "Same title to all:"
		'
		'frmLinks
		'
		Me.AcceptButton = Me.btnAdd
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(385, 281)
		Me.Controls.Add(Me.grpOpts)
		Me.Controls.Add(Me.btnAdd)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.txtLinks)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmLinks"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Tag = "#lnk_board"
		Me.Text = "Add links from clipboard"
		Me.grpOpts.ResumeLayout(False)
		Me.grpOpts.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents txtLinks As System.Windows.Forms.TextBox
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnAdd As System.Windows.Forms.Button
	Friend WithEvents chkStart As System.Windows.Forms.CheckBox
	Friend WithEvents grpOpts As System.Windows.Forms.GroupBox
	Friend WithEvents chkExplSearch As System.Windows.Forms.CheckBox
	Friend WithEvents txtSameName As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
