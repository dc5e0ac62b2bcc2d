Public Class FrmConfiguracao
    Private Sub btnSalvar_Click(sender As Object, e As EventArgs) Handles btnSalvar.Click
        ' Each box is written, even empty, to this user's registry under GeraXML\CONFIG, replacing
        ' earlier values.
        SaveSetting("GeraXML", "CONFIG", "IP", txtServer.Text)
        SaveSetting("GeraXML", "CONFIG", "BANCO", txtBanco.Text)
        SaveSetting("GeraXML", "CONFIG", "USUARIO", txtUsuario.Text)
        SaveSetting("GeraXML", "CONFIG", "SENHA", txtSenha.Text)
        SaveSetting("GeraXML", "CONFIG", "CAMINHO", txtCaminhoRel.Text)
        End
    End Sub
End Class
