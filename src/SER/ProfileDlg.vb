Namespace SER
''' <summary>
''' Edits MainFrm.temprow: one labelled box a column but the key. OK writes the boxes back into the
''' row, an empty box as empty text; Cancel leaves the row as it was.
''' </summary>
Public Class ProfileDlg
    Inherits System.Windows.Forms.Form
    Private ReadOnly boxes As New Collections.Generic.List(Of TextBox)

    Public Sub New()
        Dim i As Integer
        Dim ok As New Button
        Dim cancel As New Button
        For i = 1 To MainFrm.temprow.Table.Columns.Count - 1
            Dim caption As New Label
            Dim box As New TextBox
            caption.SetBounds(10, 30 * i - 20, 100, 20)
            caption.Text = MainFrm.temprow.Table.Columns(i).ColumnName
            box.SetBounds(120, 30 * i - 20, 250, 20)
            box.Text = MainFrm.temprow(i).ToString
            boxes.Add(box)
            Controls.AddRange(New Control() {caption, box})
        Next
        ok.SetBounds(200, 30 * i - 10, 80, 28)
        ok.Text = "OK"
        ok.DialogResult = DialogResult.OK
        AddHandler ok.Click, AddressOf ok_Click
        cancel.SetBounds(290, 30 * i - 10, 80, 28)
        cancel.Text = "Cancel"
        cancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {ok, cancel})
        AcceptButton = ok
        CancelButton = cancel
        ClientSize = New Size(380, 30 * i + 30)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Text = "Profile"
    End Sub

    Private Sub ok_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        For i = 1 To boxes.Count
            MainFrm.temprow(i) = boxes(i - 1).Text
        Next
    End Sub
End Class
End Namespace
