<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStats2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStats2))
        Me.tab = New System.Windows.Forms.TabControl()
        Me.tabBuy = New System.Windows.Forms.TabPage()
        Me.lnkMail = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnBuy = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtStatsSummary = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtMail = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtStatsPublic = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtStatsPersonal = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.tabSerial = New System.Windows.Forms.TabPage()
        Me.btnResult = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.tab.SuspendLayout()
        Me.tabBuy.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSerial.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tab
        '
        Me.tab.Controls.Add(Me.tabBuy)
        Me.tab.Controls.Add(Me.tabSerial)
        Me.tab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab.Location = New System.Drawing.Point(0, 0)
        Me.tab.Name = "tab"
        Me.tab.SelectedIndex = 0
        Me.tab.Size = New System.Drawing.Size(461, 356)
        Me.tab.TabIndex = 1
        '
        'tabBuy
        '
        Me.tabBuy.Controls.Add(Me.lnkMail)
        Me.tabBuy.Controls.Add(Me.Label5)
        Me.tabBuy.Controls.Add(Me.btnBuy)
        Me.tabBuy.Controls.Add(Me.btnCancel)
        Me.tabBuy.Controls.Add(Me.txtStatsSummary)
        Me.tabBuy.Controls.Add(Me.Label4)
        Me.tabBuy.Controls.Add(Me.txtMail)
        Me.tabBuy.Controls.Add(Me.Label3)
        Me.tabBuy.Controls.Add(Me.txtStatsPublic)
        Me.tabBuy.Controls.Add(Me.Label2)
        Me.tabBuy.Controls.Add(Me.txtStatsPersonal)
        Me.tabBuy.Controls.Add(Me.Label1)
        Me.tabBuy.Controls.Add(Me.PictureBox1)
        Me.tabBuy.Location = New System.Drawing.Point(4, 22)
        Me.tabBuy.Name = "tabBuy"
        Me.tabBuy.Padding = New System.Windows.Forms.Padding(3)
        Me.tabBuy.Size = New System.Drawing.Size(453, 330)
        Me.tabBuy.TabIndex = 0
        Me.tabBuy.Tag = "#msg16"
        Me.tabBuy.Text = "#msg16"
        Me.tabBuy.UseVisualStyleBackColor = True
        '
        'lnkMail
        '
        Me.lnkMail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkMail.AutoSize = True
        Me.lnkMail.Location = New System.Drawing.Point(8, 298)
        Me.lnkMail.Name = "lnkMail"
        Me.lnkMail.Padding = New System.Windows.Forms.Padding(5)
        Me.lnkMail.Size = New System.Drawing.Size(69, 23)
        Me.lnkMail.TabIndex = 10
        Me.lnkMail.TabStop = True
        Me.lnkMail.Tag = "#msg52"
        Me.lnkMail.Text = "LinkLabel1"
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.Label5.Location = New System.Drawing.Point(93, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(352, 126)
        Me.Label5.TabIndex = 9
        Me.Label5.Tag = "title"
        Me.Label5.Text = "title"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBuy
        '
        Me.btnBuy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBuy.Enabled = False
        Me.btnBuy.Location = New System.Drawing.Point(280, 298)
        Me.btnBuy.Name = "btnBuy"
        Me.btnBuy.Size = New System.Drawing.Size(75, 23)
        Me.btnBuy.TabIndex = 4
        Me.btnBuy.Tag = "#msg13"
        Me.btnBuy.Text = "#msg13"
        Me.btnBuy.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(361, 298)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Tag = "#cancel"
        Me.btnCancel.Text = "#cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'txtStatsSummary
        '
        Me.txtStatsSummary.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtStatsSummary.Location = New System.Drawing.Point(8, 251)
        Me.txtStatsSummary.Multiline = True
        Me.txtStatsSummary.Name = "txtStatsSummary"
        Me.txtStatsSummary.ReadOnly = True
        Me.txtStatsSummary.Size = New System.Drawing.Size(437, 41)
        Me.txtStatsSummary.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 231)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Tag = "#msg15"
        Me.Label4.Text = "#msg15"
        '
        'txtMail
        '
        Me.txtMail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtMail.Location = New System.Drawing.Point(96, 202)
        Me.txtMail.Name = "txtMail"
        Me.txtMail.Size = New System.Drawing.Size(349, 20)
        Me.txtMail.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 205)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Tag = ""
        Me.Label3.Text = "E-mail"
        '
        'txtStatsPublic
        '
        Me.txtStatsPublic.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtStatsPublic.Location = New System.Drawing.Point(96, 176)
        Me.txtStatsPublic.Name = "txtStatsPublic"
        Me.txtStatsPublic.Size = New System.Drawing.Size(349, 20)
        Me.txtStatsPublic.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 179)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Tag = "#msg26"
        Me.Label2.Text = "#msg26"
        '
        'txtStatsPersonal
        '
        Me.txtStatsPersonal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtStatsPersonal.Location = New System.Drawing.Point(96, 150)
        Me.txtStatsPersonal.Name = "txtStatsPersonal"
        Me.txtStatsPersonal.Size = New System.Drawing.Size(349, 20)
        Me.txtStatsPersonal.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 153)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Tag = "#msg25"
        Me.Label1.Text = "#msg25"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.paypal
        Me.PictureBox1.Location = New System.Drawing.Point(8, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(72, 72)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'tabSerial
        '
        Me.tabSerial.Controls.Add(Me.btnResult)
        Me.tabSerial.Controls.Add(Me.txtResult)
        Me.tabSerial.Controls.Add(Me.Label7)
        Me.tabSerial.Controls.Add(Me.Label6)
        Me.tabSerial.Controls.Add(Me.PictureBox2)
        Me.tabSerial.Location = New System.Drawing.Point(4, 22)
        Me.tabSerial.Name = "tabSerial"
        Me.tabSerial.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSerial.Size = New System.Drawing.Size(453, 330)
        Me.tabSerial.TabIndex = 1
        Me.tabSerial.Tag = "#msg17"
        Me.tabSerial.Text = "#msg17"
        Me.tabSerial.UseVisualStyleBackColor = True
        '
        'btnResult
        '
        Me.btnResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResult.Location = New System.Drawing.Point(285, 298)
        Me.btnResult.Name = "btnResult"
        Me.btnResult.Size = New System.Drawing.Size(151, 23)
        Me.btnResult.TabIndex = 13
        Me.btnResult.Tag = "#msg19"
        Me.btnResult.Text = "#msg19"
        Me.btnResult.UseVisualStyleBackColor = True
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Location = New System.Drawing.Point(11, 171)
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(434, 65)
        Me.txtResult.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 155)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(45, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Tag = "#msg18"
        Me.Label7.Text = "#msg18"
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.Label6.Location = New System.Drawing.Point(93, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(352, 126)
        Me.Label6.TabIndex = 10
        Me.Label6.Tag = "title"
        Me.Label6.Text = "title"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.serial_72
        Me.PictureBox2.Location = New System.Drawing.Point(8, 6)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(72, 72)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        '
        'frmStats2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(461, 356)
        Me.Controls.Add(Me.tab)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStats2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmBuy"
        Me.tab.ResumeLayout(False)
        Me.tabBuy.ResumeLayout(False)
        Me.tabBuy.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSerial.ResumeLayout(False)
        Me.tabSerial.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tab As System.Windows.Forms.TabControl
    Friend WithEvents tabBuy As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tabSerial As System.Windows.Forms.TabPage
    Friend WithEvents txtStatsPublic As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtStatsPersonal As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtStatsSummary As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtMail As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnBuy As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnResult As System.Windows.Forms.Button
    Friend WithEvents lnkMail As System.Windows.Forms.LinkLabel
End Class
