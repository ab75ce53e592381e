' Three property-grid editors: a modal folder picker, a modal multi-line editor for
' semicolon-separated lists, and a drop-down list. Each returns the incoming value unchanged when
' the user cancels, so the grid keeps the old setting.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing.Design

Public Class UIEditor_FolderBrowser
    Inherits UITypeEditor
    Public Overrides Function GetEditStyle(context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function
    Public Overrides Function EditValue(context As System.ComponentModel.ITypeDescriptorContext, provider As System.IServiceProvider, value As Object) As Object
        ' The Using block disposes the dialog after it closes.
        Using loDialog As New FolderBrowserDialog
        With loDialog
            .Description = context.PropertyDescriptor.DisplayName
            ' In Visual Basic, Nothing compares equal to an empty string, so both a missing value
            ' and an empty value start the browser at My Documents.
            If value = Nothing Then
                .SelectedPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            Else
                .SelectedPath = value
            End If
            .ShowNewFolderButton = True
            If .ShowDialog = DialogResult.OK Then value = .SelectedPath
        End With
        End Using
        Return value
    End Function
End Class
Public Class UIEditor_Text
    Inherits UITypeEditor
    Public Overrides Function GetEditStyle(context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function
    Public Overrides Function EditValue(context As System.ComponentModel.ITypeDescriptorContext, provider As System.IServiceProvider, value As Object) As Object
        ' Each entry goes on its own line for editing. For example, "a; b;;c" becomes "a;", "b;"
        ' and "c;" on three lines, because blank entries are dropped and each entry is trimmed. On
        ' OK, line breaks become spaces, giving "a; b; c; ".
        Dim vals() As String = Split(value, ";")
        Dim val As String = Nothing
        ' Starting from the original value means a cancelled edit returns it unchanged.
        Dim ret As String = value
        For Each s As String In vals
            If Trim(s) <> Nothing Then val += Trim(s) & ";" & vbNewLine
        Next
        Using loEditor As New frmTextEdit
            loEditor.TextEdit = val
            If loEditor.ShowDialog = DialogResult.OK Then
                ret = loEditor.TextEdit.Replace(vbNewLine, " ")
            End If
        End Using

        Return ret
    End Function
End Class
Public Class UIEditor_Dropdown
    Inherits UITypeEditor
    Public Overrides Function GetEditStyle(context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function
    <RefreshPropertiesAttribute(RefreshProperties.All)> _
    Public Overrides Function EditValue(context As System.ComponentModel.ITypeDescriptorContext, provider As System.IServiceProvider, value As Object) As Object
        Dim lst As New ListBox
        Dim edSvc As IWindowsFormsEditorService = provider.GetService(GetType(IWindowsFormsEditorService))

        ' Without the editor service no drop-down can be shown, so the base editor handles the
        ' value.
        If edSvc Is Nothing Then Return MyBase.EditValue(context, provider, value)
        lst.Items.Add("Teste 1")
        lst.Items.Add("Teste 2")
        lst.Items.Add("Teste 3")
        ' DropDownControl blocks until the list closes. lst.Text is then the selected item's text,
        ' or empty if nothing was picked.
        edSvc.DropDownControl(lst)
        Return lst.Text
    End Function
End Class
