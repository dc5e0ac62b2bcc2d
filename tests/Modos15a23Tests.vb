''' <summary>
''' Modes 15, 17, 18, 19 and 23: admissions and selection processes of a firm of their own (150s),
''' read from the database by each mode's menu and read button, and the XML written with their
''' values.
''' </summary>
Public Class Modos15a23Tests

    ''' <summary>Connects for the firm and month, clicks the mode's menu element and turns the source to the database.</summary>
    Private Shared Sub Prepara(firma As Integer, mes As Integer, elemento As String)
        ' Ambiente.Prepara seeds AFPAI02 only for firm 1 and month 12; the firm and month are
        ' switched after it.
        Ambiente.Prepara()
        CadSis.CodFirma = firma
        CadSis.Mes = mes
        Menu(elemento)
        ' CSVButton toggles the source; the assert checks that this click left it on the database.
        Clica(Tela.CSVButton)
        Assert.True(CadSis.SemCSV)
    End Sub

    ''' <summary>Clicks Gerar XML and returns the file the generator wrote today in its folder ("" when none).</summary>
    Private Shared Function Gera(pasta As String, arquivo As String) As String
        ' For example, the admission test reads
        ' CaminhoB\Audesp\<entity>\AdmissaoEfetivos\2024\AdmissaoEfetivosXML-<today as
        ' dd-MM-yyyy>.xml.
        Dim caminho = IO.Path.Combine(CadSis.CaminhoB & "\Audesp\" & CadSis.NomeEntidade & "\" & pasta & "\" & CadSis.Ano & "\", arquivo & "-" & Today.ToString("dd-MM-yyyy") & ".xml")
        ' The file is removed first, so one left by an earlier run on the same day cannot pass for
        ' this click's output.
        IO.File.Delete(caminho)
        Clica(Tela.GerarButton)
        ' An empty string means the generator wrote nothing, as
        ' UmArquivoSoLevaUmConcursoOuProcessoPendente expects.
        Return If(IO.File.Exists(caminho), IO.File.ReadAllText(caminho, Text.Encoding.GetEncoding("ISO-8859-1")), "")
    End Function

    ''' <summary>
    ''' A contest of the firm (edital 10/02/2023, validity to 10/02/2025, extended 15/03/2025) whose
    ''' homologation the firm's employee 1 signed. Returns its ID.
    ''' </summary>
    Private Shared Function Concurso(firma As Integer, tipo As String, numero As Integer) As Integer
        ' Only one responsible is inserted, on the first call; its CPF is the 99988877766 that the
        ' admission XML shows.
        If CInt(Escalar("SELECT COUNT(*) FROM ResponsavelInformacoesEletronica")) = 0 Then Executa("INSERT INTO ResponsavelInformacoesEletronica (CPF) VALUES ('99988877766')")
        ' DATA is the validity end, 10/02/2025, from which the temporary XML takes anoPrazo 2025
        ' and mesPrazo 2. The homologation date 01/06/2023 fills three fields.
        ' CodigoResponsavelHomologacao 1 is employee 1, whose function 20 appears as
        ' codigoCargoResponsavelHomologacao.
        Executa("INSERT INTO Concurso (CODEMP,CODFIRMA,NUMERO,ANO,DESCRICAO,TIPO,DATA,ProrrogadoData,DataPublicacaoEdital,MeioPublicacaoEdital,DataPublicacaoListaClassificacao," &
                "DataAtoHomologacaoConcurso,DataValidadeInicial,DataPublicacaoHomologacao,PermiteAtribPontoTitulo,VagasEspeciaisAfro,VagasEspeciaisDef,CodigoResponsavelHomologacao) " &
                "VALUES (1,@firma,@numero,2023,'CONCURSO',@tipo,@data,@prorrogado,@edital,'DIARIO OFICIAL',@lista,@homologacao,@homologacao,@homologacao,'N',0,0,1)",
                New With {firma, numero, tipo, .data = New Date(2025, 2, 10), .prorrogado = New Date(2025, 3, 15), .edital = New Date(2023, 2, 10),
                          .lista = New Date(2023, 5, 2), .homologacao = New Date(2023, 6, 1)})
        ' The highest ID is the row just inserted, since tests never run in parallel (the assembly
        ' turns parallelization off).
        Return CInt(Escalar("SELECT MAX(ID) FROM Concurso"))
    End Function

    ''' <summary>Function 20 of the firm's month (court code 2020, 5 vacancies).</summary>
    Private Shared Sub Funcao(firma As Integer, mes As Integer, exercicio As Integer, Optional provimento As Integer = 1)
        ' CodigoTCE 2020 becomes the codigoCargo of the admission XML, and VAGAS 5 becomes the
        ' numVagasCargoFuncao of the contest XMLs.
        Executa("INSERT INTO AFPAI06 (CODEMP,CODFIRMA,ANO,MES,CODFUN,DESCRICAO,CodigoTCE,PROVIMENTO,ExercicioAtividade,VAGAS) VALUES (1,@firma,@ano,@mes,20,'PROFESSOR','2020',@provimento,@exercicio,5)",
                New With {firma, .ano = AnoTeste, mes, provimento, exercicio})
    End Sub

    ''' <summary>An active employee of function 20, admitted on the 2nd of the month for 180 days, ranked by chapa in the contest.</summary>
    Private Shared Sub Admitido(firma As Integer, mes As Integer, chapa As Integer, nome As String, cpf As String, concurso As Integer?, Optional semProcesso As Integer = 0)
        Executa("INSERT INTO AFPAI09 (CODEMP,CODFIRMA,CHAPA,NOME,CPF,PIS) VALUES (1,@firma,@chapa,@nome,@cpf,'12345678901')", New With {firma, chapa, nome, cpf})
        Executa("INSERT INTO AFPAI07 (CODEMP,CODFIRMA,ANO,MES,CHAPA,CGFUNCAO,FUNCDESCR,ATIVID,DTAADMISSAO) VALUES (1,@firma,@ano,@mes,@chapa,20,'PROFESSOR',0,@admissao)",
                New With {firma, .ano = AnoTeste, mes, chapa, .admissao = New Date(AnoTeste, mes, 2)})
        ' DataPrazoDeterminado is the admission date plus 180 days: for month 8, 02/08/2024 + 180
        ' = 29/01/2025, the dataTermino asserted later. ClassificacaoConcurso takes the chapa, so
        ' chapa 1 ranks first.
        Executa("INSERT INTO TrabalhadorAdmissao (CODEMP,CODFIRMA,CHAPA,IdConcurso,houveEntregaDeclaracaoBens,DataPrazoDeterminado,admissaoTemporariaSemProcessoSeletivo,ClassificacaoConcurso) " &
                "VALUES (1,@firma,@chapa,@concurso,'S',@fim,@semProcesso,@chapa)", New With {firma, chapa, concurso, .fim = New Date(AnoTeste, mes, 2).AddDays(180), semProcesso})
    End Sub

    <Fact>
    Public Sub AdmissaoEfetivosMostraOAdmitidoEGeraOXML()
        ' Firm 151 in month 4, one of the months the admission generation accepts.
        Prepara(151, 4, "AdmissaoEfetivosElement")
        Funcao(151, 4, exercicio:=1)
        Admitido(151, 4, 1, "ANA SOUZA", "11122233344", Concurso(151, "Concurso Público Efetivo", 7))
        Clica(Tela.LerCSVButton)
        ' Inválidos/Inconsistentes/Pendentes/Enviados: the one admission is pending.
        Assert.Equal("0/0/1/0", Contadores())
        Assert.True(Tela.GerarButton.Enabled And Tela.ImprimirButton.Enabled)
        Dim arquivo = Gera("AdmissaoEfetivos", "AdmissaoEfetivosXML")
        ' dataAdmissao is the 2nd of month 4, and numeroProcessoSelecao is the contest's number,
        ' 7.
        For Each trecho In {"<adm:codigoCargo>2020</adm:codigoCargo>", "<gen:Numero>11122233344</gen:Numero>", "<adm:nomeAdmitido>ANA SOUZA</adm:nomeAdmitido>",
                            "<adm:dataAdmissao>2024-04-02</adm:dataAdmissao>", "<ap:numeroProcessoSelecao>7</ap:numeroProcessoSelecao>", "<gen:Numero>99988877766</gen:Numero>"}
            Assert.Contains(trecho, arquivo)
        Next
    End Sub

    <Fact>
    Public Sub AdmissaoEfetivosListaAdmitidoSemData()
        Prepara(165, 4, "AdmissaoEfetivosElement")
        Funcao(165, 4, exercicio:=1)
        ' Neither admission has a contest; chapa 2 then loses its admission date, and the read
        ' must still list both as pending with no message.
        Admitido(165, 4, 1, "JOANA PIRES", "12312312312", Nothing)
        Admitido(165, 4, 2, "KAIO REIS", "32132132132", Nothing)
        Executa("UPDATE AFPAI07 SET DTAADMISSAO = NULL WHERE CODFIRMA = 165 AND CHAPA = 2")
        Clica(Tela.LerCSVButton)
        Assert.Empty(Mensagens)
        Assert.Equal("0/0/2/0", Contadores())
    End Sub

    <Fact>
    Public Sub ContratacaoSemProcessoSeletivoGeraOXMLComOFundamentoLegal()
        Prepara(152, 8, "TemporarioSemProcessoSeletivoElement")
        Funcao(152, 8, exercicio:=3, provimento:=5)
        ' A vacancy change on function 20 that points to act 100/2024, type 6; the act's row below
        ' is what fundamentoLegal renders as Lei 100/2024.
        Executa("INSERT INTO HistoricoVagas (CODEMP,CODFIRMA,CODFUN,TIPOALTERACAO,TIPOATO,NUMEROATO,ANOATO,VAGAS) VALUES (1,152,20,1,6,100,2024,5)")
        Executa("INSERT INTO AtosNormativo (CODEMP,CODFIRMA,Numero,Ano,Tipo,Descricao) VALUES (1,152,100,2024,6,'')")
        Admitido(152, 8, 1, "BRUNO LIMA", "22233344455", Nothing, semProcesso:=1)
        Clica(Tela.LerCSVButton)
        Assert.Equal("0/0/1/0", Contadores())
        ' prazoMaximoContratacao 180 is the span from the admission to the DataPrazoDeterminado
        ' that Admitido sets.
        Dim arquivo = Gera("ContratacaoTemporariosSemProcessoSeletivo", "ContratacaoTemporariosSemProcessoSeletivoXML")
        For Each trecho In {"<ctsps:fundamentoLegal>Lei 100/2024</ctsps:fundamentoLegal>", "<ctsps:prazoMaximoContratacao>180</ctsps:prazoMaximoContratacao>",
                            "<ctsps:nomeContratado>BRUNO LIMA</ctsps:nomeContratado>", "<ctsps:dataTermino>2025-01-29</ctsps:dataTermino>"}
            Assert.Contains(trecho, arquivo)
        Next
        Assert.DoesNotContain("numeroDecreto", arquivo)
    End Sub

    <Fact>
    Public Sub ConcursoPublicoEfetivoGeraOXMLComAProrrogacao()
        Prepara(153, 12, "ConcursoPublicoEfetivoElement")
        Funcao(153, 12, exercicio:=1)
        ' One contest is shared by both admissions, so one file holds both classified candidates.
        Dim id = Concurso(153, "Concurso Público Efetivo", 8)
        Admitido(153, 12, 1, "CARLA DIAS", "33344455566", id)
        Admitido(153, 12, 2, "DANIEL REIS", "44455566677", id)
        Clica(Tela.LerCSVButton)
        Assert.Equal("0/0/2/0", Contadores())
        ' 731 = 365 days from 2023 to 2024 plus 366 from 2024 to 2025, since that span takes in
        ' 29/02/2024; 764 = 731 + 18 days left in February 2025 + 15 in March.
        Dim arquivo = Gera("ConcursoPublicoEfetivo", "ConcursoPublicoEfetivoXML")
        ' Prazo inicial and prorrogação count from the edital (10/02/2023) to 10/02/2025 and 15/03/2025.
        For Each trecho In {"<ap:diaPrazo>731</ap:diaPrazo>", "<ap:diaPrazo>764</ap:diaPrazo>", "<pro:dtPublicProrrogConcurso>2025-03-15</pro:dtPublicProrrogConcurso>",
                            "<lcl:nomeClassificado>CARLA DIAS</lcl:nomeClassificado>", "<lcl:codigoCargoResponsavelHomologacao>20</lcl:codigoCargoResponsavelHomologacao>"}
            Assert.Contains(trecho, arquivo)
        Next
        ' ClassificacaoConcurso follows the chapa, so CARLA (1) is listed before DANIEL (2).
        Assert.True(arquivo.IndexOf("CARLA DIAS") < arquivo.IndexOf("DANIEL REIS"))
    End Sub

    <Fact>
    Public Sub ConcursoPublicoTemporarioGeraOXMLComFuncaoEClassificados()
        Prepara(154, 12, "ConcursoPublicoTemporarioElement")
        Funcao(154, 12, exercicio:=3)
        Admitido(154, 12, 1, "ELISA MOTA", "55566677788", Concurso(154, "Concurso Público Temporário", 9))
        Clica(Tela.LerCSVButton)
        Assert.Equal("0/0/1/0", Contadores())
        Dim arquivo = Gera("ConcursoPublicoTemporario", "ConcursoPublicoTemporarioXML")
        ' anoPrazo and mesPrazo split the validity end, 10/02/2025.
        For Each trecho In {"<ap:codigoFuncao>20</ap:codigoFuncao>", "<ap:anoPrazo>2025</ap:anoPrazo>", "<ap:mesPrazo>2</ap:mesPrazo>",
                            "<lcl:nomeClassificado>ELISA MOTA</lcl:nomeClassificado>", "<cpt:numVagasCargoFuncao>5</cpt:numVagasCargoFuncao>",
                            "<pro:dtPublicProrrogConcurso>2025-03-15</pro:dtPublicProrrogConcurso>"}
            Assert.Contains(trecho, arquivo)
        Next
    End Sub

    <Fact>
    Public Sub ConcursoPublicoTemporarioSemProrrogacaoMostraOClassificadoEGeraOXML()
        Prepara(157, 12, "ConcursoPublicoTemporarioElement")
        Funcao(157, 12, exercicio:=3)
        Dim id = Concurso(157, "Concurso Público Temporário", 13)
        ' Without ProrrogadoData the contest has no extension, and the classified candidate must
        ' still be listed.
        Executa("UPDATE Concurso SET ProrrogadoData = NULL WHERE ID = @id", New With {id})
        Admitido(157, 12, 1, "IARA LOPES", "99900011122", id)
        Clica(Tela.LerCSVButton)
        Assert.Equal("0/0/1/0", Contadores())
        Assert.Contains("<lcl:nomeClassificado>IARA LOPES</lcl:nomeClassificado>", Gera("ConcursoPublicoTemporario", "ConcursoPublicoTemporarioXML"))
    End Sub

    ''' <summary>The court's CSV of modes 15, 17, 18, 19 and 23: a row with its sixth field is Enviado, one without it Inconsistente.</summary>
    <Fact>
    Public Sub ProcessosDeSelecaoDoCSVSaoEnviadosOuInconsistentes()
        Ambiente.Prepara()
        ' Each reader is called directly, with no menu or mode set, and yields just the statuses
        ' it gave.
        Dim leituras As New List(Of Func(Of IEnumerable(Of Integer))) From {
            Function() New AdmissaoEfetivosBusiness().LerCSV().Select(Function(x) x.Status),
            Function() New ContTempSemProcSelBusiness().LerCSV().Select(Function(x) x.Status),
            Function() New ConcursoPublicoEfetivoBusiness().LerCSV().Select(Function(x) x.Status),
            Function() New ConcursoPublicoTemporarioBusiness().LerCSV().Select(Function(x) x.Status),
            Function() New ProcessoSeletivoSimplificadoBusiness().LerCSV().Select(Function(x) x.Status)}
        For Each leitura In leituras
            ' A new temporary file for each reader: one row dated and one whose sixth field is
            ' empty.
            EscolheCSV("Município;Entidade;Número;Ano;Descrição;Data", "Vila Nova;PREFEITURA;9;2023;CONCURSO;10/02/2023", "Vila Nova;PREFEITURA;9;2023;CONCURSO;")
            ' Total is reset so that each reader's count is seen on its own; after the two rows it
            ' is 1.
            CadSis.Total = 0
            Assert.Equal({3, 1}, leitura())
            Assert.Equal(1, CadSis.Total)
        Next
    End Sub

    <Fact>
    Public Sub ProcessoSeletivoSimplificadoGeraOXMLDoProcesso()
        Prepara(155, 3, "ProcessoSeletivoSimplificadoElement")
        Funcao(155, 3, exercicio:=1)
        Admitido(155, 3, 1, "FABIO NUNES", "66677788899", Concurso(155, "Processo Seletivo Simplificado", 10))
        Clica(Tela.LerCSVButton)
        Assert.Equal("0/0/1/0", Contadores())
        ' The process's number and year go into the file name:
        ' ProcessoSeletivoSimplificadoXML-10-2023.
        Dim arquivo = Gera("ProcessoSeletivoSimplificado", "ProcessoSeletivoSimplificadoXML-10-2023")
        For Each trecho In {"<ap:numeroProcessoSelecao>10</ap:numeroProcessoSelecao>", "<ap:codigoFuncao>20</ap:codigoFuncao>", "<pss:numVagasCargoFuncao>5</pss:numVagasCargoFuncao>",
                            "<ap:CodigoEntidadePrevista>" & CadSis.CodEntidade & "</ap:CodigoEntidadePrevista>", "<pss:dataPublicacaoEdital>2023-02-10</pss:dataPublicacaoEdital>"}
            Assert.Contains(trecho, arquivo)
        Next
        ' No extension element is written, though the contest row carries a ProrrogadoData.
        Assert.DoesNotContain("prazoPrevistoProrrogacao", arquivo)
    End Sub

    <Fact>
    Public Sub AdmissoesSoSaoGeradasNosMeses4_8e12ESeHouverPendentes()
        Ambiente.Prepara()
        CadSis.Mes = 5
        ' In month 5 both generations refuse on the month, though each gets a pending (Status 2)
        ' record.
        AdmissaoEfetivosBusiness.AdmissaoEfetivosXML(New List(Of AdmissaoEfetivos) From {New AdmissaoEfetivos With {.Status = 2}})
        ContTempSemProcSelBusiness.ContratacaoTemporariosSemProcessoSeletivoXML(New List(Of ContTempSemProcSel) From {New ContTempSemProcSel With {.Status = 2}})
        CadSis.Mes = 4
        ' Month 4 is allowed, but with only an Enviado (Status 3) record there is nothing to
        ' generate.
        AdmissaoEfetivosBusiness.AdmissaoEfetivosXML(New List(Of AdmissaoEfetivos) From {New AdmissaoEfetivos With {.Status = 3}})
        Assert.Equal({"A Admissão de Efetivos deve ser gerada somente nos meses 4, 8 ou 12.",
                      "A Contratação de Temporários sem Processo Seletivo deve ser gerada somente nos meses 4, 8 ou 12.",
                      "Os dados já foram gerados!"}, Mensagens)
    End Sub

    <Fact>
    Public Sub UmArquivoSoLevaUmConcursoOuProcessoPendente()
        Prepara(156, 12, "ConcursoPublicoEfetivoElement")
        Funcao(156, 12, exercicio:=1)
        ' Two pending admissions in different contests (11 and 12), so the file is refused.
        Admitido(156, 12, 1, "GABI", "77788899900", Concurso(156, "Concurso Público Efetivo", 11))
        Admitido(156, 12, 2, "HUGO", "88899900011", Concurso(156, "Concurso Público Efetivo", 12))
        Clica(Tela.LerCSVButton)
        Assert.Equal("", Gera("ConcursoPublicoEfetivo", "ConcursoPublicoEfetivoXML"))
        ' Called directly: two pending temporary contests with different Ids, then two pending
        ' processes with different numbers, each refused with its own message.
        ConcursoPublicoTemporarioBusiness.ConcursoPublicoTemporarioXML(New List(Of ConcursoPublicoTemporario) From {
            New ConcursoPublicoTemporario With {.Id = 1, .Status = 2}, New ConcursoPublicoTemporario With {.Id = 2, .Status = 2}})
        ProcessoSeletivoSimplificadoBusiness.ProcessoSeletivoSimplificadoXML(New List(Of ProcessoSeletivoSimplificado) From {
            New ProcessoSeletivoSimplificado With {.numeroProcessoSelecao = "1", .anoProcessoSelecao = 2024, .Status = 2},
            New ProcessoSeletivoSimplificado With {.numeroProcessoSelecao = "2", .anoProcessoSelecao = 2024, .Status = 2}})
        ' The messages come in the order the three generations ran.
        Assert.Equal(3, Mensagens.Count)
        Assert.Contains("mais de um concurso pendente", Mensagens(0))
        Assert.Contains("mais de um concurso público temporário pendente", Mensagens(1))
        Assert.StartsWith("Existem registros de processos seletivos diferentes.", Mensagens(2))
    End Sub

End Class
