Imports System.Text
Public Class frmStats2
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmBuy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nfo As New CommonLib.ComputerInfo
        txtStatsSummary.Text = nfo.GetKey()
        Me.Text = CommonLib.SharedClass.GetStringValue("msg11")
        Label5.Text = CommonLib.SharedClass.GetStringValue("msg12").Replace("<#msg12>", CommonLib.SharedClass.GetStringValue("msg13"))
        Label6.Text = CommonLib.SharedClass.GetStringValue("msg14")
        CommonLib.SharedClass.SetText(Me)
        txtStatsPersonal.Select()
    End Sub

    Private Sub txtMail_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMail.Validating
        txtMail.Text = txtMail.Text.Trim
        If txtMail.Text = "" Then
            ShowStats()
            Exit Sub
        End If
        If CommonLib.SharedClass.ValidateEmail(txtMail.Text) = False Then
            e.Cancel = True
            CommonLib.SharedClass.ObmetoMsgBox(CommonLib.SharedClass.GetStringValue("mail_invalid"), CommonLib.SharedClass.MessageBoxType.Exclamation, "E-mail")
        Else
            ShowStats()
        End If
    End Sub
    Private Sub ShowStats()
        btnBuy.Enabled = txtMail.Text.Trim.Trim <> "" And _
        txtStatsPersonal.Text.Trim <> "" And _
        txtStatsPublic.Text.Trim <> ""
    End Sub
    Private Sub txtFirstName_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtStatsPersonal.Validating
        txtStatsPersonal.Text = txtStatsPersonal.Text.Trim
        ShowStats()
    End Sub

    Private Sub txtLastName_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtStatsPublic.Validating
        txtStatsPublic.Text = txtStatsPublic.Text.Trim
        ShowStats()
    End Sub

    Private Sub btnBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuy.Click
        If CommonLib.SharedClass.ObmetoMsgBox(CommonLib.SharedClass.GetStringValue("msg20"), CommonLib.SharedClass.MessageBoxType.Question, CommonLib.SharedClass.GetStringValue("msg13")) = Windows.Forms.DialogResult.Yes Then
            Dim sb As New Text.StringBuilder()
            sb.AppendLine(String.Format(CommonLib.SharedClass.GetStringValue("msg31"), txtStatsPersonal.Text))
            sb.AppendLine(String.Format(CommonLib.SharedClass.GetStringValue("msg32"), txtStatsPublic.Text))
            sb.AppendLine(String.Format(CommonLib.SharedClass.GetStringValue("msg33"), txtMail.Text))
            sb.AppendLine(String.Format(CommonLib.SharedClass.GetStringValue("msg34"), My.Application.Info.AssemblyName))
            sb.AppendLine(String.Format(CommonLib.SharedClass.GetStringValue("msg35"), txtStatsSummary.Text))
            If CommonLib.SharedClass.SendEmail(CommonLib.SharedClass.GetStringValue("msg30"), sb.ToString, CommonLib.SharedClass.GetStringValue("msg45"), txtMail.Text, CommonLib.SharedClass.GetStringValue("msg29"), CommonLib.SharedClass.GetStringValue("msg28")) Then
                CommonLib.SharedClass.ObmetoMsgBox(CommonLib.SharedClass.GetStringValue("msg21"), CommonLib.SharedClass.MessageBoxType.Information, CommonLib.SharedClass.GetStringValue("msg13"))
                Dim u As String = String.Format(CommonLib.SharedClass.GetStringValue("msg27"), txtStatsSummary.Text)
                System.Diagnostics.Process.Start(u)
            Else
                CommonLib.SharedClass.ObmetoMsgBox(CommonLib.SharedClass.GetStringValue("msg22"), CommonLib.SharedClass.MessageBoxType.Exclamation, CommonLib.SharedClass.GetStringValue("msg13"))
            End If
        End If
    End Sub
    Private Sub btnValid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResult.Click
        Dim nfo As New CommonLib.ComputerInfo
        Dim pcID As String = nfo.GetKey()
        CommonLib.Crypt2.EncryptionAlgorithm = CommonLib.Crypt2.Algorithm.TripleDES
        CommonLib.Crypt2.Encoding = CommonLib.Crypt2.EncodingType.hex
        CommonLib.Crypt2.Key = CommonLib.SharedClass.GetStringValue("msg2") & pcID
        CommonLib.Crypt2.Content = txtResult.Text
        If CommonLib.Crypt2.DecryptString() Then
            If CommonLib.Crypt2.Content.Trim.ToUpper = pcID.Trim.ToUpper Then
                CommonLib.Crypt2.EncryptString(txtResult.Text)
                My.Computer.Registry.LocalMachine.OpenSubKey(CommonLib.SharedClass.GetStringValue("msg3"), True).SetValue(CommonLib.SharedClass.GetStringValue("msg4"), CommonLib.Crypt2.Content)

                Dim tempPath As String, o As CommonLib.Filing
                Dim job As New TempJob2
                tempPath = String.Format(CommonLib.SharedClass.GetStringValue("msg5"), Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
                o = New CommonLib.Filing
                job.width = CommonLib.Crypt2.Content
                o.SaveFile(tempPath, job, CommonLib.SharedClass.GetStringValue("msg2") & pcID)
                System.IO.File.SetCreationTime(tempPath, CDate(CommonLib.SharedClass.GetStringValue("msg9")))
                System.IO.File.SetLastWriteTime(tempPath, CDate(CommonLib.SharedClass.GetStringValue("msg10")))
                System.IO.File.SetLastAccessTime(tempPath, CDate(CommonLib.SharedClass.GetStringValue("msg10")))
                System.IO.File.SetAttributes(tempPath, System.IO.FileAttributes.Hidden)
                CommonLib.SharedClass.SendEmail(CommonLib.SharedClass.GetStringValue("msg36"), String.Format(CommonLib.SharedClass.GetStringValue("msg37"), pcID.Trim.ToUpper), CommonLib.SharedClass.GetStringValue("msg39"))
                CommonLib.SharedClass.ObmetoMsgBox(CommonLib.SharedClass.GetStringValue("msg23"), CommonLib.SharedClass.MessageBoxType.Information, CommonLib.SharedClass.GetStringValue("msg13"))
                Me.DialogResult = Windows.Forms.DialogResult.Abort
                Me.Close()
            Else
                CommonLib.SharedClass.SendEmail(CommonLib.SharedClass.GetStringValue("msg38"), String.Format(CommonLib.SharedClass.GetStringValue("msg37"), pcID.Trim.ToUpper), CommonLib.SharedClass.GetStringValue("msg39"))

                CommonLib.SharedClass.ObmetoMsgBox(CommonLib.SharedClass.GetStringValue("msg24"), CommonLib.SharedClass.MessageBoxType.Error, CommonLib.SharedClass.GetStringValue("msg13"))
            End If
        Else
            CommonLib.SharedClass.SendEmail(CommonLib.SharedClass.GetStringValue("msg38"), String.Format(CommonLib.SharedClass.GetStringValue("msg37"), pcID.Trim.ToUpper), CommonLib.SharedClass.GetStringValue("msg39"))
            CommonLib.SharedClass.ObmetoMsgBox(CommonLib.SharedClass.GetStringValue("msg24"), CommonLib.SharedClass.MessageBoxType.Error, CommonLib.SharedClass.GetStringValue("msg13"))
        End If
    End Sub
    Private Sub lnkMail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkMail.LinkClicked
        System.Diagnostics.Process.Start(String.Format("mailto:{0}", CommonLib.SharedClass.GetStringValue("msg52")))
    End Sub

End Class
