''' <summary>
''' Modes 7 and 9 to 14: payroll rows of a firm of their own (80s) read by each mode's menu and
''' read button, shown with their status, and the XML of modes 7, 11, 12 and 14 written with their
''' values.
''' </summary>
Public Class Modos7a14Tests

    ''' <summary>Connects for the firm and clicks the mode's menu element.</summary>
    Private Sub Prepara(firma As Integer, elemento As String)
        ' CodFirma is set before Menu runs, so the mode opens for that firm. Grouping is then
        ' turned off, so each test starts by reading one firm.
        Ambiente.Prepara()
        CadSis.CodFirma = firma
        Menu(elemento)
        Tela.agruparFirmasCheckBox.Checked = False
    End Sub

    ''' <summary>
    ''' Casts the grid's DataSource to the list type the mode produces. The cast throws if the mode
    ''' bound a list of another type.
    ''' </summary>
    Private Shared Function Linhas(Of T)() As List(Of T)
        Return CType(Tela.CSVGridControl.DataSource, List(Of T))
    End Function

    ''' <summary>The newest XML file whose name holds parte, under CadSis.CaminhoB.</summary>
    Private Shared Function XML(parte As String) As String
        ' CaminhoB is split into a folder and a name prefix. Entries with that prefix may be files
        ' or folders, and each folder contributes its files.
        Dim pasta = IO.Path.GetDirectoryName(CadSis.CaminhoB)
        Dim arquivos = IO.Directory.GetFileSystemEntries(pasta, IO.Path.GetFileName(CadSis.CaminhoB) & "*").
            SelectMany(Function(x) If(IO.Directory.Exists(x), IO.Directory.GetFiles(x), {x})).Where(Function(x) x.Contains(parte))
        ' Among the files whose path contains parte, the one written last is read as ISO-8859-1,
        ' so the test sees the XML just generated. Last throws when no file matches.
        Return IO.File.ReadAllText(arquivos.OrderBy(Function(x) IO.File.GetLastWriteTime(x)).Last, Text.Encoding.GetEncoding("ISO-8859-1"))
    End Function

    ''' <summary>The firm's AUDESP parameters (a Prefeitura), the function 10, the pay items 1 (earnings) and 600 (deductions, classification 20) and the bank.</summary>
    Private Shared Sub Cadastros(firma As Integer)
        ' This row gives entity 12345 and code 6291, which later appear as ANA's
        ' CodigoEntidadeFuncao and CodigoMunicipioFuncao.
        Executa("INSERT INTO TbAudesp (CODEMP,CodFirma,Codigo,NomeEntidade,TipoEntidade,CadastroEntidade) VALUES (1,@firma,6291,'PREFEITURA',1,12345)", New With {firma})
        Funcao(firma, 10, Nothing)
        Item(firma, 1, 101, 1) : Item(firma, 600, 201, 20)
        ' The bank, the code table and the calculation types are shared by every firm, so each is
        ' inserted only when missing. The code-table check looks at code 20 alone but inserts 1,
        ' 20, 22 and 27 together.
        If Escalar("SELECT COUNT(*) FROM AFPAI04 WHERE CODBANCO = 1") = 0 Then Executa("INSERT INTO AFPAI04 (CODEMPRESA,CODBANCO,COD_BANCO) VALUES (1,1,'001')")
        If Escalar("SELECT COUNT(*) FROM [FolhaAuxiliar].[dbo].CodigoTabela WHERE CODIGO = 20") = 0 Then Executa("INSERT INTO [FolhaAuxiliar].[dbo].CodigoTabela (CODIGO,DESCRICAO) VALUES (1,'SALARIO'), (20,'INSS'), (22,'FGTS'), (27,'FALTAS')")
        If Escalar("SELECT COUNT(*) FROM TipoCalculo WHERE id = 1") = 0 Then Executa("INSERT INTO TipoCalculo (id,Descricao) VALUES (1,'Mensal'), (2,'Rescisão')")
    End Sub

    Private Shared Sub Funcao(firma As Integer, codigo As Integer, cargoPolitico As Integer?)
        ' Inserts a cargo (TIPOCADASTRO 2) with GERAAUDESP 1. cargoPolitico is the political cargo
        ' number the remuneração test looks up, and NULL marks an ordinary cargo.
        Executa("INSERT INTO AFPAI06 (CODEMP,CODFIRMA,ANO,MES,CODFUN,DESCRICAO,GERAAUDESP,PROVIMENTO,TIPOCADASTRO,CargoPolitico,Regime) VALUES (1,@firma,@ano,@mes,@codigo,'CARGO',1,1,2,@cargoPolitico,1)", New With {firma, .ano = AnoTeste, .mes = MesTeste, codigo, cargoPolitico})
    End Sub

    Private Shared Sub Item(firma As Integer, codigo As Integer, tipoVerba As Integer, codTab As Integer)
        Executa("INSERT INTO AFPAI03 (CODEMP,CODFIRMA,ANO,MES,CODVENDES,DesDet,TipoVerba,CODTAB,GeraAudesp) VALUES (1,@firma,@ano,@mes,@codigo,'ITEM',@tipoVerba,@codTab,1)", New With {firma, .ano = AnoTeste, .mes = MesTeste, codigo, tipoVerba, codTab})
    End Sub

    Private Shared Sub Valor(firma As Integer, chapa As Integer, codigo As Integer, valor As Decimal, Optional tabela As String = "AFPAI12", Optional movto As Integer = 1)
        ' The table name is concatenated into the SQL. The tests pass AFPAI12 (the default),
        ' AFPAI16 or AFPAI20, and movto goes to MOVTO.
        Executa("INSERT INTO " & tabela & " (CODEMP,CODFIRMA,ANO,MES,CHAPA,MOVTO,CODVENDES,VALVENDES) VALUES (1,@firma,@ano,@mes,@chapa,@movto,@codigo,@valor)", New With {firma, .ano = AnoTeste, .mes = MesTeste, chapa, movto, codigo, valor})
    End Sub

    ''' <summary>A person of the month with a bank account, a lotação and the values of items 1 and 600.</summary>
    Private Shared Sub Pessoa(firma As Integer, chapa As Integer, nome As String, cpf As String, vencimento As Decimal, desconto As Decimal,
                              Optional tipmovto As Integer = 0, Optional tabela As String = "AFPAI12", Optional funcao As Integer = 10)
        Executa("INSERT INTO AFPAI09 (CODEMP,CODFIRMA,CHAPA,NOME,CPF,DTNASC,Qualificacao) VALUES (1,@firma,@chapa,@nome,@cpf,@nasc,'1')", New With {firma, chapa, nome, cpf, .nasc = New Date(1980, 5, 10)})
        Executa("INSERT INTO AFPAI07 (CODEMP,CODFIRMA,ANO,MES,CHAPA,CGFUNCAO,ATIVID,TIPMOVTO,TIPOPREV,DTAADMISSAO,RegimeJuridico,BCOPagto,NROCONTA,Agencia) VALUES (1,@firma,@ano,@mes,@chapa,@funcao,0,@tipmovto,2,@adm,1,1,'1234-5','0321')",
                 New With {firma, .ano = AnoTeste, .mes = MesTeste, chapa, funcao, tipmovto, .adm = New Date(2010, 2, 1)})
        ' Two lotação rows, with TPREGISTRO 1 and 2, both under the person's function.
        Executa("INSERT INTO LOTACAOAGP (CODEMP,CODFIRMA,CHAPA,FUNCAO,TPREGISTRO,SITUACAO,FUNCAOGOVERNO) VALUES (1,@firma,@chapa,@funcao,1,1,1), (1,@firma,@chapa,@funcao,2,1,1)", New With {firma, chapa, funcao})
        ' Vencimento goes under item 1 and desconto under item 600, both in the same table.
        Valor(firma, chapa, 1, vencimento, tabela) : Valor(firma, chapa, 600, desconto, tabela)
    End Sub

    <Fact>
    Public Sub FolhaOrdinariaMostraAgentesEPensionistasDaFirma()
        ' Firm 81 is read on its own; firm 82 is read only when grouping is on.
        Prepara(81, "folhaOrdinariaElement")
        Cadastros(81) : Cadastros(82)
        Pessoa(81, 1, "ANA", "11111111111", 3000, 330)
        ' tipmovto 10 shows as a pensioner ("S") and 0 as not one ("N").
        Pessoa(81, 2, "BIA", "22222222222", 1500, 150, tipmovto:=10)
        Pessoa(82, 1, "CAIO", "33333333333", 2000, 220)

        Clica(Tela.LerCSVButton)
        Dim folha = Linhas(Of FolhaOrdinaria)()
        ' Liquido is vencimento minus desconto: 3000 − 330 = 2670 and 1500 − 150 = 1350.
        Assert.Equal({"ANA 3000 330 2670 N", "BIA 1500 150 1350 S"}, folha.Select(Function(x) $"{x.Nome} {CDec(x.Vencimento):0} {CDec(x.Desconto):0} {CDec(x.Liquido):0} {x.Pensionista}"))
        Assert.Equal("0/0/2/0", Contadores())
        Assert.False(Tela.GerarButton.Enabled)

        Tela.agruparFirmasCheckBox.Checked = True
        ' With grouping on, CAIO of firm 82 joins the list, giving 3 rows.
        Clica(Tela.LerCSVButton)
        Assert.Equal(3, Linhas(Of FolhaOrdinaria)().Count)

        ' Monthly only: the pensioner's monthly deductions, and her own entity and municipality.
        Executa("UPDATE AFPAI07 SET Entidade = '777', Municipio = '5555' WHERE CODFIRMA = 81 AND CHAPA = 2")
        Tela.agruparFirmasCheckBox.Checked = False
        Tela.calculoRescisorioCheckBox.Checked = False
        Clica(Tela.LerCSVButton)
        Assert.Equal({"ANA 330 12345 6291", "BIA 150 777 5555"}, Linhas(Of FolhaOrdinaria)().Select(Function(x) $"{x.Nome} {CDec(x.Desconto):0} {x.CodigoEntidadeFuncao} {x.CodigoMunicipioFuncao}"))
    End Sub

    <Fact>
    Public Sub FolhaSuplementarPedeUmCalculoEGeraOXML()
        Prepara(83, "folhaSuplementarElement")
        Cadastros(83)
        Pessoa(83, 1, "DANI", "44444444444", 1000, 110)
        Pessoa(83, 2, "EVA", "55555555555", 800, 80, tipmovto:=10)
        ' FABIO is on leave (Ativid 3) with no leave record of his own: only DANI has one.
        Pessoa(83, 3, "FABIO", "66666666666", 500, 50)
        ' FABIO, with ATIVID 3, is left out of the reading below. DANI, who has the AFPAI99 row
        ' with a return date, is listed.
        Executa("UPDATE AFPAI07 SET ATIVID = 3 WHERE CODFIRMA = 83 AND CHAPA = 3")
        Executa("INSERT INTO AFPAI99 (CODEMP,CODFIRMA,CHAPA,Tipo,RETORNO) VALUES (1,83,1,1,@retorno)", New With {.retorno = New Date(2025, 3, 1)})
        ' With no calculation box marked, the reading stops at the message.
        Clica(Tela.LerCSVButton)
        Assert.Contains("Selecione ao menos um cálculo!", Mensagens)

        Tela.calculoMensalCheckBox.Checked = True
        ' The date typed as dd/MM/yyyy comes out as 2024-12-20 in the XML.
        Tela.dataPagamentoTextBox.Text = "20/12/2024"
        Clica(Tela.LerCSVButton)
        Assert.Equal({"DANI 1000 110 N", "EVA 800 80 S"}, Linhas(Of FolhaSuplementar)().Select(Function(x) $"{x.Nome} {CDec(x.Vencimento):0} {CDec(x.Desconto):0} {x.Pensionista}"))
        Clica(Tela.GerarButton)
        Dim arquivo = XML("FolhaSuplementarXML")
        Assert.Contains("<rem:DataPagamento>2024-12-20</rem:DataPagamento>", arquivo)
        Assert.Contains("<gen:Numero>44444444444</gen:Numero>", arquivo)
        ' Net totals are 1000 − 110 = 890.00 for DANI and 800 − 80 = 720.00 for EVA, with a dot as
        ' the decimal sign.
        Assert.Contains("<rem:totalGeralDaRemuneracaoLiquida>890.00</rem:totalGeralDaRemuneracaoLiquida>", arquivo)
        ' The pensioner's monthly deductions, not the termination ones (none here).
        Assert.Contains("<rem:totalGeralDaRemuneracaoLiquida>720.00</rem:totalGeralDaRemuneracaoLiquida>", arquivo)
    End Sub

    <Fact>
    Public Sub FolhaSuplementarLeRescisoesEPensionistasDeOutraFirma()
        ' Firms 92 and 93 in month 11, so that reading all firms finds only theirs.
        Prepara(92, "folhaSuplementarElement")
        Cadastros(92) : Cadastros(93)
        Pessoa(92, 1, "LIA", "17171717171", 700, 70, tabela:="AFPAI20")
        Pessoa(92, 2, "MIRO", "18181818181", 600, 60, tipmovto:=10, tabela:="AFPAI20")
        Pessoa(93, 3, "NEIDE", "19191919191", 900, 90, tipmovto:=10)
        ' Every table with a month column is moved to month 11 for both firms, and CadSis.Mes
        ' follows.
        For Each tabela In {"AFPAI03", "AFPAI06", "AFPAI07", "AFPAI12", "AFPAI20"} : Executa("UPDATE " & tabela & " SET MES = 11 WHERE CODFIRMA IN (92, 93)") : Next
        CadSis.Mes = 11
        Tela.agruparFirmasCheckBox.Checked = True
        Dim valores = Function() Linhas(Of FolhaSuplementar)().Select(Function(x) $"{x.Nome} {CDec(x.Vencimento):0} {CDec(x.Desconto):0} {x.Pensionista}")

        Tela.calculoMensalCheckBox.Checked = True : Tela.calculoRescisorioCheckBox.Checked = True
        Clica(Tela.LerCSVButton)
        ' With both calculations marked, LIA and MIRO come from AFPAI20 and NEIDE from AFPAI12 of
        ' firm 93. Without the termination box only NEIDE remains.
        Assert.Equal({"LIA 700 70 N", "MIRO 600 60 S", "NEIDE 900 90 S"}, valores())
        Tela.calculoRescisorioCheckBox.Checked = False
        Clica(Tela.LerCSVButton)
        Assert.Equal({"NEIDE 900 90 S"}, valores())
    End Sub

    <Fact>
    Public Sub FolhaOrdinariaParaNoItemComTipoDeVerbaInvalido()
        Prepara(89, "folhaOrdinariaElement")
        Cadastros(89)
        ' Item 601 pairs TipoVerba 101 with CODTAB 20, the classification item 600 uses with
        ' TipoVerba 201. With a value for JOAO, the reading stops with the message and binds no
        ' grid.
        Item(89, 601, 101, 20)
        Pessoa(89, 1, "JOAO", "10101010101", 1000, 100)
        Valor(89, 1, 601, 10)
        Clica(Tela.LerCSVButton)
        Assert.Contains("Tipo de Verba inválido. Item: 601 - ITEM", Mensagens)
        Assert.Null(Tela.CSVGridControl.DataSource)
    End Sub

    <Fact>
    Public Sub PagamentoDaFolhaLeOsCalculosMarcadosEGeraOXML()
        Prepara(84, "pagamentoFolhaElement")
        Cadastros(84)
        Pessoa(84, 1, "FABIO", "66666666666", 2000, 200)
        ' GIL's values sit only in AFPAI16, and he is listed only once the décimo terceiro box is
        ' marked. FABIO's payment is 2000 − 200 = 1800.
        Pessoa(84, 2, "GIL", "77777777777", 500, 0, tabela:="AFPAI16")
        Clica(Tela.LerCSVButton)
        Assert.Equal({"FABIO 1800.00"}, Linhas(Of PagamentoFolhaOrdinaria)().Select(Function(x) $"{x.Nome} {x.ValorPagto}"))

        Tela.decimoTerceiroCheckBox.Checked = True
        Clica(Tela.LerCSVButton)
        Assert.Equal({"FABIO 1800.00", "GIL 500.00"}, Linhas(Of PagamentoFolhaOrdinaria)().Select(Function(x) $"{x.Nome} {x.ValorPagto}"))
        ' The month of this payment date, January, becomes MesPagamento 01.
        Tela.dataPagamentoTextBox.Text = "05/01/2025"
        Clica(Tela.GerarButton)
        Dim arquivo = XML("PagamentoFolhaOrdinariaXML")
        Assert.Contains("<pfo:MesPagamento>01</pfo:MesPagamento>", arquivo)
        Assert.Contains("<pfo:valorPagoContaCorrente>1800.00</pfo:valorPagoContaCorrente>", arquivo)

        ' With GERAAUDESP null on the firm's function, the reading stops with a message naming
        ' that function.
        Executa("UPDATE AFPAI06 SET GERAAUDESP = NULL WHERE CODFIRMA = 84")
        Clica(Tela.LerCSVButton)
        Assert.Contains("Função 10 - CARGO - não informada se gera audesp.", Mensagens)
    End Sub

    <Fact>
    Public Sub AposentadoPensionistaGeraOXMLDaFirmaUmaVezSo()
        Prepara(85, "aposentadoPensionistaElement")
        ' Cadastros is not called here. HELIO (tipmovto 7) is in firm 85 and IRIS (10) in firm 86,
        ' so with grouping off only HELIO is listed.
        Pessoa(85, 1, "HELIO", "88888888888", 0, 0, tipmovto:=7)
        Pessoa(86, 1, "IRIS", "99999999999", 0, 0, tipmovto:=10)
        Clica(Tela.LerCSVButton)
        Assert.Equal({"HELIO"}, Linhas(Of AposentadoPensionista)().Select(Function(x) x.Nome))
        Assert.Equal("0/0/1/0", Contadores())

        Clica(Tela.GerarButton)
        Assert.Contains("<gen:Numero>88888888888</gen:Numero>", XML("AposentadoPensionistaXML"))
        ' Once its XML has been generated, firm 85's people are no longer listed.
        Clica(Tela.LerCSVButton)
        Assert.Empty(Linhas(Of AposentadoPensionista)())
    End Sub

    <Fact>
    Public Sub AposentadoPensionistaMarcaAsFirmasListadasSoComOArquivoGerado()
        ' Firms 90 and 91 in month 11, so that reading all firms finds only theirs.
        Prepara(90, "aposentadoPensionistaElement")
        ' JULIO's CPF has only 10 digits.
        Pessoa(90, 1, "JULIO", "2020202020", 0, 0, tipmovto:=7)
        Pessoa(91, 1, "KARLA", "21212121212", 0, 0, tipmovto:=10)
        Executa("UPDATE AFPAI07 SET MES = 11 WHERE CODFIRMA IN (90, 91)")
        CadSis.Mes = 11
        Tela.agruparFirmasCheckBox.Checked = True
        Clica(Tela.LerCSVButton)
        Clica(Tela.GerarButton)
        Assert.Contains("CPF inválido: 2020202020. O CPF deve possuir 11 números.", Mensagens)
        ' Generation failed on JULIO's CPF, and this reading lists both people again, so neither
        ' firm was marked.
        Clica(Tela.LerCSVButton)
        Assert.Equal({"JULIO", "KARLA"}, Linhas(Of AposentadoPensionista)().Select(Function(x) x.Nome).OrderBy(Function(x) x))

        ' With an 11-digit CPF, generation succeeds and the next reading lists no one from either
        ' firm.
        Executa("UPDATE AFPAI09 SET CPF = '20202020202' WHERE CODFIRMA = 90")
        Clica(Tela.LerCSVButton)
        Clica(Tela.GerarButton)
        Assert.Contains("<gen:Numero>21212121212</gen:Numero>", XML("AposentadoPensionistaXML"))
        Clica(Tela.LerCSVButton)
        Assert.Empty(Linhas(Of AposentadoPensionista)())
    End Sub

    <Fact>
    Public Sub ResumoDaFolhaSomaPorCargoEPorMovimento()
        Prepara(87, "resumoFolhaElement")
        Cadastros(87)
        ' Function 11 is political cargo 1. Item 900 uses CODTAB 22, the FGTS code of the code
        ' table.
        Funcao(87, 11, 1)
        Item(87, 900, 209, 22)
        Pessoa(87, 1, "LUIS", "12121212121", 3000, 330)
        Pessoa(87, 2, "MARA", "13131313131", 9000, 500, funcao:=11)
        ' LUIS gets 240 under item 900, and 50 under item 600 in AFPAI20 as movement 2.
        Valor(87, 1, 900, 240)
        Valor(87, 1, 600, 50, "AFPAI20", 2)
        ' Movement 1 is calculation type 1 (Mensal) and movement 2 is type 2 (Rescisão).
        Executa("INSERT INTO Movimento (IdTipoCalculo,MOVTO,CodEmp,codfirma,ano,mes) VALUES (1,1,1,87,@ano,@mes), (2,2,1,87,@ano,@mes)", New With {.ano = AnoTeste, .mes = MesTeste})
        Dim valores = Function(x As ResumoFolhaOrdinaria) String.Join(" ", x.ValorFGTS, x.ValorGeralPolitico, x.ValorGeralNaoPolitico, x.ValorProprioNaoPolitico)

        Clica(Tela.LerCSVButton)
        ' Ungrouped there is one row: FGTS 240, political 500 (MARA's deduction) and non-political
        ' 330 (LUIS's). Grouping by movement adds movement 2's row, with the 50 as non-political.
        Assert.Equal({"240,0000 500,0000 330,0000 0.0000"}, Linhas(Of ResumoFolhaOrdinaria)().Select(valores))
        Tela.agruparMovimentoCheckBox.Checked = True
        Clica(Tela.LerCSVButton)
        Assert.Equal({"240,0000 500,0000 330,0000 0.0000", "0,0000 0.0000 50,0000 0.0000"}, Linhas(Of ResumoFolhaOrdinaria)().Select(valores))
        Assert.Equal("0/0/2/0", Contadores())
    End Sub

    <Fact>
    Public Sub RemuneracaoDosAgentesPoliticosTemQuatorzeLinhasPorAgente()
        Prepara(88, "remuneracaoElement")
        Cadastros(88)
        Funcao(88, 11, 1) : Funcao(88, 12, 2)
        ' Item 700 uses CODTAB 27, the absence (faltas) code.
        Item(88, 700, 202, 27)
        ' NINA holds political cargo 1 and OTO political cargo 2.
        Pessoa(88, 1, "NINA", "14141414141", 10000, 1500, funcao:=11)
        Pessoa(88, 2, "OTO", "15151515151", 5000, 500, funcao:=12)
        Valor(88, 1, 700, 500)
        Valor(88, 1, 1, 10000, "AFPAI16")

        Clica(Tela.LerCSVButton)
        Dim remuneracao = Linhas(Of RemuneracaoAgentePoliticos)()
        ' Two agents with fourteen rows each give 28. The check below takes NINA's rows 12 to 14.
        Assert.Equal(28, remuneracao.Count)
        ' Row 12 is 10000 gross minus 1500 of other deductions and 500 of absences, which gives
        ' 8000. Row 13 takes the 10000 from AFPAI16 with no deductions. Row 14 is all zero with an
        ' empty net value.
        Assert.Equal({"12 10000,00 1500,00 500,00 8000,00", "13 10000,00 0 0 10000,00", "14 0 0 0 "},
                     remuneracao.Where(Function(x) x.CPF = "14141414141" AndAlso x.Mes >= 12).Select(Function(x) $"{x.Mes} {x.RemuneracaoBruta} {x.OutrasDeducoes} {x.DeducoesFaltas} {x.RemuneracaoLiquida}"))
        ' No agent holds political cargo 3, so a message names that cargo.
        Assert.Contains("Não foi encontrado nenhum agente com o cargo político 3 - Secretário Municipal!", Mensagens)

        ' PAULO is a second holder of political cargo 1, and the next reading reports both
        ' holders.
        Pessoa(88, 3, "PAULO", "16161616161", 100, 0, funcao:=11)
        Clica(Tela.LerCSVButton)
        Assert.Contains(Mensagens, Function(m) m.StartsWith("Foram encontrados 2 agentes com o cargo político 1"))
    End Sub

    <Fact>
    Public Sub ConcessaoDeReajusteGeraOXMLDosCargosDaEntidade()
        Prepara(1, "concessaoReajusteElement")
        Clica(Tela.LerCSVButton)
        Assert.Equal({1, 2, 3}, Linhas(Of Concessao)().Select(Function(x) x.Cargo))
        Clica(Tela.GerarButton)
        ' Three cargos without a reajuste each write "Nenhum reajuste concedido", so splitting on
        ' it gives four parts.
        Assert.Equal(3, XML("ConcessaoXML").Split({"Nenhum reajuste concedido"}, StringSplitOptions.None).Length - 1)
        Assert.DoesNotContain("Erro ao Gerar XML!", Mensagens)

        ' Amounts as typed, with no thousands separator in the XML, also when generated again.
        Dim reajuste As New Concessao With {.Cargo = 1, .Reajuste = True, .MesAtual = 3, .Indice = "IPCA", .ValorAnterior = "10000", .ValorAtual = "11000,5", .Legislacao = "Lei 1"}
        ' Generated twice from the same record. The newest file still holds 10000.00 and 11000.50,
        ' with the comma turned into a dot and no thousands separator.
        ConcessaoBusiness.ConcessaoXML(New List(Of Concessao) From {reajuste})
        ConcessaoBusiness.ConcessaoXML(New List(Of Concessao) From {reajuste})
        Assert.Contains("<reaj:ValorAnterior>10000.00</reaj:ValorAnterior>", XML("ConcessaoXML"))
        Assert.Contains("<reaj:ValorAtual>11000.50</reaj:ValorAtual>", XML("ConcessaoXML"))
    End Sub

End Class
