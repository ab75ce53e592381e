' Shows a Statistics object in a property grid, with its last reset date in the title. The dialog
' result tells the caller whether the counters were reset.
Imports Obmeto.CommonLib

Public Class frmStats

  Private loStatistics As Statistics

  Public Sub New(ByVal toStatistics As Statistics)
    InitializeComponent()
    loStatistics = toStatistics
    Me.proGrd.SelectedObject = loStatistics
    Me.Text = String.Format(SharedClass.GetStringValue("stats_title"), Format(loStatistics.LastReset, "yyyy-MM-dd"))
    SharedClass.SetText(Me)
  End Sub

  Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
    ' Only a confirmed reset returns OK, which tells ShowStats to save.
    If SharedClass.ObmetoMsgBox(SharedClass.GetStringValue("reset_confirm"), SharedClass.MessageBoxType.mbQue) = Windows.Forms.DialogResult.Yes Then
      loStatistics.Reset()
      proGrd.Update()
      Me.DialogResult = Windows.Forms.DialogResult.OK
      Me.Close()
    End If
  End Sub

  Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
    ' OK returns Cancel because nothing was changed, so the caller skips saving.
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub frmStats_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    SharedClass.ObmetoParentForm = Me
  End Sub
End Class
