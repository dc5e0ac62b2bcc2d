''' <summary>
''' The start: CadSis.CONECTA_SQL from the saved settings, then dbPrincipal.CarregaVariaveis.
''' </summary>
Public Class InicioTests

    <Fact>
    Public Sub ConectaECarregaOsParametrosDaEntidade()
        ' Prepara has already connected and run CarregaVariaveis, so these values come from firm
        ' 1's entity parameters.
        Ambiente.Prepara()
        Assert.Equal(1, CadSis.CodEmp)
        Assert.False(String.IsNullOrEmpty(CadSis.NomeEntidade))
        Assert.Empty(Ambiente.Mensagens)
    End Sub

    <Fact>
    Public Sub CarregaOCaminhoXSDDaEntidade()
        Ambiente.Prepara()
        Executa("UPDATE TbAudesp SET CaminhoXSD = 'C:\xsd' WHERE CODEMP = 1 AND CodFirma = 1")
        Try
            ' This runs again because Prepara loaded the parameters before the update; the Finally
            ' puts NULL back for the tests that share the database.
            Call New dbPrincipal().CarregaVariaveis()
            Assert.Equal("C:\xsd", CadSis.CaminhoXSD)
        Finally
            Executa("UPDATE TbAudesp SET CaminhoXSD = NULL WHERE CODEMP = 1 AND CodFirma = 1")
        End Try
    End Sub

    <Fact>
    Public Sub SemConfiguracaoPedeAConfiguracao()
        Ambiente.Prepara()
        Dim servidor As String = GetSetting("GeraXML", "CONFIG", "IP", "")
        ' Without the saved server, CONECTA_SQL answers "CONFIG" instead of connecting.
        DeleteSetting("GeraXML", "CONFIG", "IP")
        Try
            Assert.Equal("CONFIG", CadSis.CONECTA_SQL())
        Finally
            SaveSetting("GeraXML", "CONFIG", "IP", servidor)
        End Try
    End Sub

    <Fact>
    Public Sub ServidorForaDoArAvisaErro()
        Ambiente.Prepara()
        ' Nothing listens on port 1, so the connection fails; the Prepara in the Finally saves the
        ' real port again.
        SaveSetting("GeraXML", "CONFIG", "IP", "127.0.0.1,1")
        Try
            Assert.Equal("ERRADO", CadSis.CONECTA_SQL())
        Finally
            Ambiente.Prepara()
        End Try
    End Sub

End Class
