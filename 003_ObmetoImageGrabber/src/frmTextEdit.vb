' Edits a string in a dialog: setting TextEdit fills the text box, and only an OK click copies the
' typed text back.
Option Explicit On
Option Strict On

Imports Obmeto.CommonLib.SharedClass

Public Class frmTextEdit

    Private mcText As String
    Public Property TextEdit() As String
        Get
            Return mcText
        End Get
        Set(ByVal value As String)
            mcText = value
            txtText.Text = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetText(Me)

    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Other ways of closing leave TextEdit at its last assigned value.
        mcText = Me.txtText.Text
    End Sub

    Private Sub frmTextEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtText.SelectionLength = 0
        ' Puts the caret at the end of the text, with nothing selected.
        txtText.SelectionStart = txtText.Text.Length
    End Sub
End Class
