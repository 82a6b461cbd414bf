''' <summary>
''' Modal dialog that reports the user's choice through DialogResult: OK, Cancel, or Retry from the
''' move button. The move button is enabled only while the name box holds non-blank text, rechecked
''' on activation and on every edit.
''' </summary>
Public Class TransferDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMove.Click
        ' Retry is used as the result for a move, so a move stays distinct from a plain OK.
        Me.DialogResult = Windows.Forms.DialogResult.Retry
        Me.Close()
    End Sub

    Private Sub TransferDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.SetButtonMoveState()
        TextBoxName.SelectAll()
        TextBoxName.Focus()
    End Sub

    Private Sub TextBoxName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxName.TextChanged
        Me.SetButtonMoveState()
    End Sub

    Private Sub SetButtonMoveState()
        ' Trim makes a whitespace-only name count as empty; for example, "  " disables the move
        ' button.
        If Me.TextBoxName.Text.Trim = "" Then
            Me.ButtonMove.Enabled = False
        Else
            Me.ButtonMove.Enabled = True
        End If
    End Sub
End Class
