' A dialog listing ignored links with their reasons as checkable rows. It writes the check states
' back into the list it was given when the user confirms.
Imports Obmeto.CommonLib

Public Class frmIgnored
    Private loIgnored As List(Of IgnoreItem)

    Public Sub New(ByRef toIgnoreList As List(Of IgnoreItem))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        loIgnored = toIgnoreList
        For Each li As IgnoreItem In loIgnored
            ' The row's Name holds the item's Key, which btnOk_Click uses to find the matching
            ' IgnoreItem again.
            With lst.Items.Add(li.Link)
                .Name = li.Key
                .SubItems.Add(li.Rule)
                .Checked = li.Integrated
            End With
        Next
        btnCheck.Text = GetStringValue("chk_all")
        lst.Columns(0).Text = GetStringValue("lnk")
        lst.Columns(1).Text = GetStringValue("reason")
        SetText(Me)
    End Sub

    Private Sub btnCheck_Click(sender As System.Object, e As System.EventArgs) Handles btnCheck.Click
        ' The button's Tag records the toggle state. Any Tag other than "U", including an unset
        ' one, makes the click uncheck every row and set the Tag to "U". The next click checks
        ' every row and sets it to "C".
        If btnCheck.Tag = "U" Then
            btnCheck.Tag = "C"
            btnCheck.Text = GetStringValue("unchk_all")
            For Each li As ListViewItem In lst.Items
                li.Checked = True
            Next
        Else
            btnCheck.Tag = "U"
            btnCheck.Text = GetStringValue("chk_all")
            For Each li As ListViewItem In lst.Items
                li.Checked = False
            Next
        End If
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        ' Each row updates only the first IgnoreItem with the same Key. Rows with no matching Key
        ' are ignored.
        For Each li As ListViewItem In lst.Items
            For Each ol As IgnoreItem In loIgnored
                If ol.Key = li.Name Then
                    ol.Integrated = li.Checked
                    Exit For
                End If
            Next
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' On a dialog shown modally, setting DialogResult closes it, so the check states are not
        ' written back.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
