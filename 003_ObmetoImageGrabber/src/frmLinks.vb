Imports Obmeto.CommonLib

Public Class frmLinks
	''' <summary>
	''' Set only by the Cancel button and never cleared, so a later GetLinks call on the same
	''' instance after a Cancel returns an empty list.
	''' </summary>
	Private llCancelWasPressed As Boolean
	Private mlStartDownloading As String
	Private mlDoExploratory As Boolean
	''' <summary>
	''' Stays Nothing unless Add is clicked or the title box passes validation.
	''' </summary>
	Private mcSameName As String

	Public ReadOnly Property StartDownloading() As String
		Get
			Return mlStartDownloading
		End Get
	End Property

	Public ReadOnly Property DoExploratory() As Boolean
		Get
			Return mlDoExploratory
		End Get
	End Property

	Public ReadOnly Property SameName() As String
		Get
			Return mcSameName
		End Get
	End Property

	Public Sub New()
		InitializeComponent()

		SharedClass.SetText(Me)
	End Sub

	''' <summary>
	''' Preloads the text box with the clipboard text and seeds both checkboxes, then shows the
	''' modal dialog and returns the edited lines that look like web links.
	''' </summary>
	Public Function GetLinks(ByRef toParent As Object, _
							 ByVal tlStartDownloading As Boolean, _
							 ByVal tlDoExploratory As Boolean, _
							 ByVal toTitleList As List(Of String)) As List(Of String)
		Dim lcLink As String
		Dim lnCount As Integer
		Dim loLinks As List(Of String) = New List(Of String)

		txtLinks.Text = My.Computer.Clipboard.GetText
		chkStart.Visible = True
		chkStart.Checked = tlStartDownloading
		' Seeded here because CheckedChanged fires only when the value actually changes, so an
		' untouched checkbox would otherwise leave this field unset.
		mlStartDownloading = tlStartDownloading
		chkExplSearch.Checked = tlDoExploratory
		mlDoExploratory = tlDoExploratory

		If toTitleList IsNot Nothing Then
			If toTitleList.Count > 0 Then
				' Adds the titles as autocomplete suggestions for the name box.
				txtSameName.AutoCompleteCustomSource.AddRange(toTitleList.ToArray)
			End If
		End If

		' Blocks until the dialog closes, so the checkbox and title fields hold their final values
		' afterwards.
		ShowDialog(toParent)

		' Only a click on Cancel sets this flag, and Esc counts as one through CancelButton. Any
		' other way of closing still returns the links.
		If Not llCancelWasPressed Then
			' No clipboard text gives an upper bound of -1, so the loop is skipped.
			For lnCount = 0 To txtLinks.Lines.GetUpperBound(0)
				lcLink = txtLinks.Lines(lnCount).Trim
				If lcLink.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Or _
				   lcLink.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
					loLinks.Add(txtLinks.Lines(lnCount))
				End If
			Next lnCount
		End If

		Return loLinks
	End Function

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		llCancelWasPressed = True
	End Sub

	Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
		' The name is read before closing so it is kept once the dialog has returned.
		mcSameName = txtSameName.Text
		Me.Close()
	End Sub

	Private Sub chkStart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStart.CheckedChanged
		mlStartDownloading = chkStart.Checked
	End Sub

	Private Sub frmLinks_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		SharedClass.SetText(Me)
	End Sub

	Private Sub chkExplSearch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExplSearch.CheckedChanged
		mlDoExploratory = chkExplSearch.Checked
	End Sub

	Private Sub txtSameName_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSameName.Validating
		' Also records the name when focus leaves the box, so it is kept even if the dialog is
		' closed without Add.
		mcSameName = txtSameName.Text
	End Sub
End Class
