Imports Obmeto.CommonLib

''' <summary>
''' Shows the program's properties in a property grid, with their categories, names, descriptions
''' and editors. OK keeps the edited properties, Cancel drops them.
''' </summary>
Public Class frmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid writes each edit straight into the object set as its SelectedObject.
    ''' </summary>
    Private proGrd As New PropertyGrid With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' The "#ok" tag is the key SharedClass.SetText uses to give the button its text in the
    ''' selected language; the DialogResult lets a click close the dialog with OK and no handler.
    ''' </summary>
    Private btnOk As New Button With {.Tag = "#ok", .DialogResult = Windows.Forms.DialogResult.OK, .Dock = DockStyle.Right}
    Private btnCancel As New Button With {.Tag = "#cancel", .DialogResult = Windows.Forms.DialogResult.Cancel, .Dock = DockStyle.Right}

    Public ReadOnly Property Properties As CurrentAppSettings

    Public Sub New(ByVal toProperties As CurrentAppSettings)
        Properties = toProperties
        Dim loButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 28}
        loButtons.Controls.AddRange(New Control() {btnOk, btnCancel})
        Controls.AddRange(New Control() {proGrd, loButtons})
        Tag = "#settings"
        ClientSize = New Size(469, 480)
        StartPosition = FormStartPosition.CenterParent
        AcceptButton = btnOk
        CancelButton = btnCancel
        proGrd.SelectedObject = Properties
        ' Runs last, so every tagged control, including the buttons inside the panel, is already
        ' in place to receive its text.
        SharedClass.SetText(Me)
    End Sub

    Private Sub frmSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' From loading on, SharedClass.ObmetoParentForm refers to this dialog.
        SharedClass.ObmetoParentForm = Me
    End Sub
End Class
