Public NotInheritable Class AboutBox1

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' My.Application.Info describes the entry assembly, which is the host program and not this add-in,
        ' so the add-in's own assembly is read the same way.
        Dim Info As New ApplicationServices.AssemblyInfo(GetType(AboutBox1).Assembly)
        Me.Text = String.Format("حول {0}", Info.Title)
        Me.LabelProductName.Text = Info.ProductName
        Me.LabelVersion.Text = String.Format("الإصدار {0}", Info.Version.ToString)
        Me.LabelCopyright.Text = Info.Copyright
        Me.TextBoxDescription.Text = Info.Description
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub
End Class
