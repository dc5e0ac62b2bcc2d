Public NotInheritable Class Splash_Screen

    ''' <summary>
    ''' Shown by the application framework while MdiPrincipal loads. Name and version come from the
    ''' assembly, as the version label of MdiPrincipal does.
    ''' </summary>
    Private Sub Splash_Screen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblTitulo.Text = My.Application.Info.ProductName
        lblVersao.Text = "Versão: " & My.Application.Info.Version.ToString()
    End Sub

End Class
