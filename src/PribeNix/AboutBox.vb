''' <summary>
''' A dialog that fills its title and labels from the program's assembly information when it loads,
''' and closes when OK is clicked.
''' </summary>
Public NotInheritable Class AboutBox

    Private Sub AboutBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The texts come from the assembly information of the program.
        Me.Text = String.Format("About {0}", My.Application.Info.Title)
        Me.lblProductName.Text = My.Application.Info.ProductName
        ' Version.ToString writes all four parts, for example 1.2.0.0.
        Me.lblVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.lblCopyright.Text = My.Application.Info.Copyright
        Me.lblCompanyName.Text = My.Application.Info.CompanyName
        Me.tbDescription.Text = My.Application.Info.Description
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
