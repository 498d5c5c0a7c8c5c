''' <summary>
''' The list that HelpShow opens: double-click or Enter takes the chosen row, Esc leaves it.
''' </summary>
Public Class HelpDialog

    ' The grid would use Enter to move down a row, so the keys are caught before it sees them.
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Enter
                DialogResult = DialogResult.OK
                Return True
            Case Keys.Escape
                DialogResult = DialogResult.Cancel
                Return True
            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)
        End Select
    End Function

    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        ' A RowIndex of -1 is the header row and is ignored.
        If e.RowIndex >= 0 Then DialogResult = DialogResult.OK
    End Sub
End Class
