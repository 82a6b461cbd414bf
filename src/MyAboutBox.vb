''' <summary>
''' Fills the about box's labels from the application's assembly info when it loads; the OK button
''' closes it. The version label uses the LABEL_VERSION resource as a format string.
''' </summary>
Public NotInheritable Class MyAboutBox

    Private Sub AboutBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Me.LabelProductName.Text = My.Application.Info.ProductName
        ' The LABEL_VERSION resource must contain a {0} placeholder, which receives the full
        ' four-part assembly version.
        Me.LabelVersion.Text = System.String.Format(My.Resources.LABEL_VERSION, _
                                                    My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
