' Collects a feedback message and an optional sender address, then emails them through
' SharedClass.SendEmail. Both constructors set the caption and prompt label and register the form
' as SharedClass.ObmetoParentForm, which Load repeats before localizing the controls. Sending
' checks the input, can put a ComputerInfo key ahead of the text, and closes with OK only when the
' send succeeds.
Imports System.Windows.Forms
Imports System.Text

Friend Class frmFeedback

    Public Sub New(ByVal tcTitle As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = tcTitle
        Me.Label2.Text = String.Format(SharedClass.GetStringValue("feed1"), vbCrLf)

        SharedClass.ObmetoParentForm = Me

    End Sub
    Public Sub New(ByVal tcTitle As String, ByVal tcText As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = tcTitle
        ' Blank or whitespace-only text falls back to the same localized prompt the one-argument
        ' constructor uses.
        If tcText.Trim() = "" Then
            Me.Label2.Text = String.Format(SharedClass.GetStringValue("feed1"), vbCrLf)
        Else
            Me.Label2.Text = tcText
        End If

        SharedClass.ObmetoParentForm = Me

    End Sub
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click

        If Me.txtFeedback.Text = String.Empty Then SharedClass.ObmetoMsgBox(SharedClass.GetStringValue("pls_write"), SharedClass.MessageBoxType.Warning, SharedClass.GetStringValue("feed_title")) : Exit Sub

        ' The sender address is optional and is checked only when something was typed; an invalid
        ' one returns focus to that field.
        If Me.txtFrom.Text <> String.Empty Then
            If Not SharedClass.ValidateEmail(Me.txtFrom.Text) Then
                SharedClass.ObmetoMsgBox(SharedClass.GetStringValue("ask_mail"), SharedClass.MessageBoxType.Warning, SharedClass.GetStringValue("valid_mail"))
                Me.txtFrom.Focus()
                Exit Sub
            End If
        End If

        Dim lcBody As New StringBuilder
        Dim loKey As New ComputerInfo

        ' When ticked, the key line and a blank line go before the message text.
        If chkPointer.Checked Then
            lcBody.AppendLine("Customer key: " & loKey.GetKey)
            lcBody.AppendLine()
        End If

        lcBody.AppendLine(Me.txtFeedback.Text)

        ' On failure the dialog stays open with the text kept, so the user can try again.
        If SharedClass.SendEmail("Obmeto Image Grabber Experience", lcBody.ToString(), Me.txtFrom.Text) Then

            SharedClass.ObmetoMsgBox(SharedClass.GetStringValue("thank_feed"), SharedClass.MessageBoxType.Info, SharedClass.GetStringValue("feed_sent"))
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Else
            SharedClass.ObmetoMsgBox(SharedClass.GetStringValue("feed_not_sent") & vbCrLf & vbCrLf & _
                              SharedClass.GetStringValue("fedd_not_sent2").Replace("<SITE>", _
                              "http://www.product-site.example"), SharedClass.MessageBoxType.Warning, _
                              SharedClass.GetStringValue("feed_failed"))
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' When shown with ShowDialog, setting DialogResult alone ends the dialog, so no Close call
        ' is needed.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub btnNothing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNothing.Click

        ' This closes with OK without sending, so an OK result does not prove feedback was sent.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub frmFeedback_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SharedClass.ObmetoParentForm = Me

        SharedClass.SetText(Me)

        TT.SetToolTip(chkPointer, SharedClass.GetStringValue("msg50"))

    End Sub

End Class
