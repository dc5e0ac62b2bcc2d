''' <summary>
''' Dialog that fills its title and four labels when it loads and closes itself when OK is clicked.
''' </summary>
Public NotInheritable Class About

    ''' <summary>
    ''' Name, version, copyright and description come from the assembly.
    ''' </summary>
    Private Sub About_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Sobre o " & My.Application.Info.ProductName
        lblProduto.Text = My.Application.Info.ProductName
        ' Version.ToString gives all four parts, so a version 1.2 appears as 1.2.0.0.
        lblVersao.Text = "Versão: " & My.Application.Info.Version.ToString()
        lblCopyright.Text = My.Application.Info.Copyright
        lblDescricao.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
