<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStats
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStats))
    Me.proGrd = New System.Windows.Forms.PropertyGrid()
    Me.btnReset = New System.Windows.Forms.Button()
    Me.btnOk = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'proGrd
    '
    Me.proGrd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.proGrd.Location = New System.Drawing.Point(0, 0)
    Me.proGrd.Name = "proGrd"
    Me.proGrd.Size = New System.Drawing.Size(469, 348)
    Me.proGrd.TabIndex = 0
    '
    'btnReset
    '
    Me.btnReset.Location = New System.Drawing.Point(12, 361)
    Me.btnReset.Name = "btnReset"
    Me.btnReset.Size = New System.Drawing.Size(98, 23)
    Me.btnReset.TabIndex = 1
    Me.btnReset.Tag = "#reset"
    Me.btnReset.Text = "#reset"
    Me.btnReset.UseVisualStyleBackColor = True
    '
    'btnOk
    '
    Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnOk.Location = New System.Drawing.Point(382, 361)
    Me.btnOk.Name = "btnOk"
    Me.btnOk.Size = New System.Drawing.Size(75, 23)
    Me.btnOk.TabIndex = 2
    Me.btnOk.Tag = "#ok"
    Me.btnOk.Text = "#ok"
    Me.btnOk.UseVisualStyleBackColor = True
    '
    'frmStats
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.btnOk
    Me.ClientSize = New System.Drawing.Size(469, 396)
    Me.Controls.Add(Me.btnOk)
    Me.Controls.Add(Me.btnReset)
    Me.Controls.Add(Me.proGrd)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmStats"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "frmStats"
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents proGrd As System.Windows.Forms.PropertyGrid
  Friend WithEvents btnReset As System.Windows.Forms.Button
  Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
