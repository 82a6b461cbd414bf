''' <summary>
''' A modal dialog whose OK and Cancel buttons set DialogResult and close the form, so the caller
''' can read the choice.
''' </summary>
Public Class EventDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selects the name text each time the dialog is activated, so typing replaces it.
    ''' </summary>
    Private Sub EventDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBoxName.SelectAll()
        TextBoxName.Focus()
    End Sub
End Class
