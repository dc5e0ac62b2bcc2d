Public Class FrmConfiguracao
    Private Sub btnSalvar_Click(sender As Object, e As EventArgs) Handles btnSalvar.Click
        ' Each box is written, even empty, to this user's registry under GeraXML\CONFIG, replacing
        ' earlier values. The password is kept protected for this user (ProtectedData).
        SaveSetting("GeraXML", "CONFIG", "IP", txtServer.Text)
        SaveSetting("GeraXML", "CONFIG", "BANCO", txtBanco.Text)
        SaveSetting("GeraXML", "CONFIG", "USUARIO", txtUsuario.Text)
        SaveSetting("GeraXML", "CONFIG", "SENHA", Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(txtSenha.Text), Nothing, DataProtectionScope.CurrentUser)))
        SaveSetting("GeraXML", "CONFIG", "CAMINHO", txtCaminhoRel.Text)
        End
    End Sub
End Class
