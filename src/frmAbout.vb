''' <summary>
''' Fills the About dialog as it loads: its caption and four labels take the product name, version,
''' company and description from the running application's assembly information.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Everything shown comes from the assembly's own attributes.
        Me.Text = "About " & My.Application.Info.ProductName
        lblProduct.Text = My.Application.Info.ProductName
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString
        lblCompany.Text = My.Application.Info.CompanyName
        lblDescription.Text = My.Application.Info.Description
    End Sub

End Class
