''' <summary>
''' Modal name-entry dialog that closes with OK or Cancel as its DialogResult, so the caller can
''' read TextBoxName after OK.
''' </summary>
Public Class NameDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub NameDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Selecting the text on every activation lets the user type over the current name straight
        ' away.
        TextBoxName.SelectAll()
        TextBoxName.Focus()
    End Sub

End Class
