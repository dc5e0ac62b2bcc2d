''' <summary>
''' Modes 1 to 6: a CSV made like the court's and the payroll rows give each record its status and
''' the counters on screen (dbPrincipal's readers), and Importar (dbPrincipal.Gravar*) writes the
''' Inconsistente records and turns them Enviado. Each test works in a firm of its own (11 to 25, 56, 57), so
''' that other tests' rows do not count.
''' </summary>
Public Class Modos1a6Tests

    ''' <summary>
    ''' Formatted with the current culture's short date pattern, so the CSV cells carry the same
    ''' text a date of this culture would give. d1, d2 and d3 match the dates inserted into the
    ''' firms' tables below.
    ''' </summary>
    Private ReadOnly d1 As String = New Date(2020, 1, 10).ToShortDateString
    Private ReadOnly d2 As String = New Date(2021, 2, 11).ToShortDateString
    Private ReadOnly d3 As String = New Date(2022, 3, 12).ToShortDateString

    ''' <summary>
    ''' Resets the shared environment, then points CadSis at one firm, mode and sub-mode. SemCSV
    ''' False makes the readers expect a chosen CSV. Total is zeroed so that an earlier test's count
    ''' does not carry over.
    ''' </summary>
    Private Sub Prepara(modo As Integer, firma As Integer, Optional subModo As Integer = 1)
        Ambiente.Prepara()
        CadSis.CodFirma = firma
        CadSis.Modo = modo
        CadSis.SubModo = subModo
        CadSis.SemCSV = False
        CadSis.Total = 0
    End Sub

    ''' <summary>
    ''' Runs a scalar query and converts the result with CInt. The tests use it with COUNT(*) to
    ''' check what the Gravar methods wrote.
    ''' </summary>
    Private Shared Function Conta(sql As String, Optional parametros As Object = Nothing) As Integer
        Return CInt(Ambiente.Escalar(sql, parametros))
    End Function

    ''' <summary>
    ''' Inserts a person into AFPAI09 and the person's month row into AFPAI07 for AnoTeste/MesTeste,
    ''' joined by the chapa. The funcao argument goes to CGFUNCAO and ativid to ATIVID. The CPF is
    ''' stored as bare digits, while the CSV rows below write it with dots and a dash.
    ''' </summary>
    Private Sub Funcionario(firma As Integer, chapa As Integer, nome As String, cpf As String, Optional ativid As Integer = 0, Optional funcao As Integer = 0)
        Executa("INSERT INTO AFPAI09 (CODEMP,CODFIRMA,CHAPA,NOME,CPF) VALUES (1,@firma,@chapa,@nome,@cpf)", New With {firma, chapa, nome, cpf})
        Executa("INSERT INTO AFPAI07 (CODEMP,CODFIRMA,ANO,MES,CHAPA,CGFUNCAO,ATIVID) VALUES (1,@firma,@ano,@mes,@chapa,@funcao,@ativid)", New With {firma, .ano = AnoTeste, .mes = MesTeste, chapa, funcao, ativid})
    End Sub

    ''' <summary>
    ''' Inserts an AFPAI06 row for the test month. The tipo argument goes to TIPOCADASTRO: these
    ''' tests use 2 for a cargo and 1 for a função. GERAAUDESP is always 1 here, and tce and vagas
    ''' stay NULL when they are not given.
    ''' </summary>
    Private Sub CargoFuncao(firma As Integer, codigo As Integer, nome As String, tipo As Integer, Optional tce As String = Nothing, Optional vagas As Integer? = Nothing)
        Executa("INSERT INTO AFPAI06 (CODEMP,CODFIRMA,ANO,MES,CODFUN,DESCRICAO,CodigoTCE,GERAAUDESP,TIPOCADASTRO,VAGAS) VALUES (1,@firma,@ano,@mes,@codigo,@nome,@tce,1,@tipo,@vagas)",
                 New With {firma, .ano = AnoTeste, .mes = MesTeste, codigo, nome, tce, tipo, vagas})
    End Sub

    <Fact>
    Public Sub AtoNormativoLeComparaEImporta()
        Prepara(1, 11)
        ' Two acts already exist in the firm: 10/2020 also comes in the CSV, while 11/2021 does
        ' not. Tipo is stored as a code (6, 3), while the CSV gives names such as "Lei" and
        ' "Decreto". The check after writing finds Decreto 12/2022 stored with Tipo = 3.
        Executa("INSERT INTO AtosNormativo (CODEMP,CODFIRMA,Numero,Ano,Tipo,DataPublicacao,DataVigencia) VALUES (1,11,10,2020,6,@d,@d)", New With {.d = New Date(2020, 1, 10)})
        Executa("INSERT INTO AtosNormativo (CODEMP,CODFIRMA,Numero,Ano,Tipo,DataPublicacao,DataVigencia) VALUES (1,11,11,2021,3,@d,@d)", New With {.d = New Date(2021, 2, 11)})
        ' A title row and a header row come before the data rows. Other tests pass only the
        ' header, so the reader accepts both forms. The three data rows are a match, a new act and
        ' an act with an empty Data de Vigência.
        EscolheCSV("Atos Normativos;;;;;;", "Município;Entidade;Número;Ano;Tipo de Norma;Data de Publicação;Data de Vigência",
            "Vila Nova;" & Entidade & ";10;2020;Lei;" & d1 & ";" & d1,
            "Vila Nova;" & Entidade & ";12;2022;Decreto;" & d3 & ";" & d3,
            "Vila Nova;" & Entidade & ";13;2022;Portaria;" & d3 & ";")

        ' Reading sorts four cases, each into a different counter, so all four read 1. The cases
        ' are the matching 10/2020, the new 12/2022, the 13/2022 with no vigência date, and the
        ' firm's 11/2021, which is absent from the CSV.
        Dim lista As List(Of AtoNormativo) = New dbPrincipal().AtoNormativo()
        Assert.Equal("1/1/1/1", Contadores())
        Assert.Equal(2, CadSis.Total)
        ' The empty vigência cell is reported in dtErro under the name of its column.
        Assert.Equal("Data de Vigência", CadSis.dtErro.Rows(0)("Erro"))

        ' Only the Inconsistente record (12/2022) is written, and the error row stays out. One
        ' count therefore moves from the second position to the fourth: 1/1/1/1 becomes 1/0/1/2.
        Call New dbPrincipal().GravarAtoNormativo(lista)
        Assert.Equal("1/0/1/2", Contadores())
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM AtosNormativo WHERE CODFIRMA = 11 AND Numero = 12 AND Ano = 2022 AND Tipo = 3 AND DataVigencia = @d", New With {.d = New Date(2022, 3, 12)}))
        Assert.Contains("Gravado com Sucesso!", Mensagens)

        ' Reading again gives the same counters, so the written act now matches the CSV instead of
        ' showing as new.
        Call New dbPrincipal().AtoNormativo()
        Assert.Equal("1/0/1/2", Contadores())
    End Sub

    <Fact>
    Public Sub AgentePublicoLeComparaEImporta()
        Prepara(2, 12)
        ' Neither ANA nor BRUNO has the CPF of CARLA or DANI, so those two CSV rows find no one in
        ' firm 12.
        Funcionario(12, 1, "ANA", "11122233344")
        Funcionario(12, 2, "BRUNO", "22233344455")
        ' Only BRUNO gets a birth date, sex and the nationality and schooling codes. ANA keeps
        ' nulls in those columns.
        Executa("UPDATE AFPAI09 SET DTNASC = @d, SEXO = 'M', NACRAIS = 10, INSTRAIS = '9' WHERE CODFIRMA = 12 AND CHAPA = 2", New With {.d = New Date(1990, 5, 1)})
        ' ANA's row carries the firm's CPF. CARLA's row gives coded cells as "10 - Brasileira" and
        ' "9 - Superior", and DANI's row leaves the birth date empty.
        EscolheCSV("Agentes Públicos;;;;;;;;;", "Município;Entidade;Nome;CPF;PIS;Data de Nascimento;Sexo;Nacionalidade;Escolaridade;Especialidade",
            "Vila Nova;" & Entidade & ";ANA;111.222.333-44;1;" & d1 & ";Feminino;10;9;",
            "Vila Nova;" & Entidade & ";CARLA;333.444.555-66;2;" & d2 & ";Feminino;10 - Brasileira;9 - Superior;Direito",
            "Vila Nova;" & Entidade & ";DANI;444.555.666-77;3;;Feminino;10;9;")

        Dim lista As List(Of AgentePublico) = New dbPrincipal().LerAgentePublico()
        Assert.Equal("1/1/1/1", Contadores())

        ' Writing CARLA keeps only the leading number of each coded cell: NACRAIS 10 and INSTRAIS
        ' '9'. It also stores SEXO 'F' for Feminino and the CPF without punctuation, as the count
        ' below checks. DANI, with no birth date, is not written.
        Call New dbPrincipal().GravarAgentePublico(lista)
        Assert.Equal("1/0/1/2", Contadores())
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM AFPAI09 WHERE CODFIRMA = 12 AND CPF = '33344455566' AND SEXO = 'F' AND NACRAIS = 10 AND INSTRAIS = '9' AND DTNASC = @d", New With {.d = New Date(2021, 2, 11)}))
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM AFPAI09 WHERE CODFIRMA = 12 AND CPF = '44455566677'"))
    End Sub

    <Fact>
    Public Sub CargoLeComparaEImporta()
        Prepara(3, 13)
        ' PROFESSOR carries CodigoTCE 5100 and MOTORISTA carries none. In the CSV,
        ' "5100-Professor" holds that TCE code, 102 VIGIA is absent from the firm, 103 has no
        ' name, and MOTORISTA appears only in the firm.
        CargoFuncao(13, 100, "PROFESSOR", 2, "5100")
        CargoFuncao(13, 101, "MOTORISTA", 2)
        EscolheCSV("Cargos;;;", "Município;Entidade;Código;Nome",
            "Vila Nova;" & Entidade & ";5100-Professor;PROFESSOR",
            "Vila Nova;" & Entidade & ";102;VIGIA",
            "Vila Nova;" & Entidade & ";103;")

        Dim lista As List(Of Cargo) = New dbPrincipal().Cargos()
        Assert.Equal("1/1/1/1", Contadores())

        ' VIGIA is stored under CODFUN 102 taken from the CSV, for the test month, and as a cargo
        ' (TIPOCADASTRO 2).
        Call New dbPrincipal().GravarCargos(lista)
        Assert.Equal("1/0/1/2", Contadores())
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM AFPAI06 WHERE CODFIRMA = 13 AND ANO = @ano AND MES = @mes AND CODFUN = 102 AND DESCRICAO = 'VIGIA' AND TIPOCADASTRO = 2", New With {.ano = AnoTeste, .mes = MesTeste}))
    End Sub

    <Fact>
    Public Sub CargoCadastradoComoFuncaoSoMudaSeConfirmado()
        Prepara(3, 14)
        ' The firm holds 104 as a função (TIPOCADASTRO 1) while the cargo CSV lists it. Reading
        ' therefore counts it once as Inconsistente and nothing else.
        CargoFuncao(14, 104, "ASSESSOR", 1)
        EscolheCSV("Município;Entidade;Código;Nome", "Vila Nova;" & Entidade & ";104;ASSESSOR")
        Dim lista As List(Of Cargo) = New dbPrincipal().Cargos()
        Assert.Equal("0/1/0/0", Contadores())

        ' The question is closed unanswered, which is a No: nothing changes.
        Call New dbPrincipal().GravarCargos(lista)
        ' The message names the code and description of the clashing row. The row keeps
        ' TIPOCADASTRO 1.
        Assert.Contains(Mensagens, Function(m) m.StartsWith("Cargo 104 - ASSESSOR já enviado para o AUDESP"))
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM AFPAI06 WHERE CODFIRMA = 14 AND TIPOCADASTRO = 1"))

        ' Yes runs Update, which turns the função into the cargo.
        Assert.True(New CargoBusiness().Update(lista(0)))
        ' After Update, the same CSV reads as fully sent: 0/1/0/0 becomes 0/0/0/1.
        Call New dbPrincipal().Cargos()
        Assert.Equal("0/0/0/1", Contadores())
    End Sub

    <Fact>
    Public Sub FuncaoLeComparaEImporta()
        Prepara(4, 15)
        ' The firm has two funções. The CSV matches 200, brings a new 202 and has a row with no
        ' code, while 201 CHEFE appears only in the firm.
        CargoFuncao(15, 200, "DIRETOR", 1)
        CargoFuncao(15, 201, "CHEFE", 1)
        EscolheCSV("Funções;;;", "Município;Entidade;Código;Nome",
            "Vila Nova;" & Entidade & ";200;DIRETOR",
            "Vila Nova;" & Entidade & ";202;COORDENADOR",
            "Vila Nova;" & Entidade & ";;SECRETARIO")

        Dim lista As List(Of Funcao) = New dbPrincipal().Funcao()
        Assert.Equal("1/1/1/1", Contadores())

        ' COORDENADOR is stored as a função (TIPOCADASTRO 1) under CSV code 202. The row with the
        ' empty code stays out.
        Call New dbPrincipal().GravarFuncao(lista)
        Assert.Equal("1/0/1/2", Contadores())
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM AFPAI06 WHERE CODFIRMA = 15 AND CODFUN = 202 AND DESCRICAO = 'COORDENADOR' AND TIPOCADASTRO = 1"))
    End Sub

    <Fact>
    Public Sub FuncaoJaCadastradaNaFolhaParaAImportacao()
        Prepara(4, 16)
        ' 203 already exists as a cargo (TIPOCADASTRO 2), so the função CSV row clashes with it.
        CargoFuncao(16, 203, "ENGENHEIRO", 2)
        EscolheCSV("Município;Entidade;Código;Nome", "Vila Nova;" & Entidade & ";203;ENGENHEIRO")
        Dim lista As List(Of Funcao) = New dbPrincipal().Funcao()
        Assert.Equal("0/1/0/0", Contadores())

        ' The message is shown, no second AFPAI06 row is added for the firm, and the record's
        ' Status stays 1.
        Call New dbPrincipal().GravarFuncao(lista)
        Assert.Contains(Mensagens, Function(m) m.StartsWith("Função: 203 - ENGENHEIRO,  já cadastrado"))
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM AFPAI06 WHERE CODFIRMA = 16"))
        Assert.Equal(1, lista(0).Status)
    End Sub

    <Fact>
    Public Sub LotacaoLeComparaEImporta()
        Prepara(5, 17)
        CargoFuncao(17, 300, "PROFESSOR", 2)
        ' ANA, BIA and CAIO share cargo 300. The inserts below give lotações (TPREGISTRO 1) to ANA
        ' and BIA only.
        Funcionario(17, 1, "ANA", "11122233344", funcao:=300)
        Funcionario(17, 2, "BIA", "22233344455", funcao:=300)
        Funcionario(17, 3, "CAIO", "33344455566", funcao:=300)
        Executa("INSERT INTO LOTACAOAGP (CODEMP,CODFIRMA,CHAPA,FUNCAO,TPREGISTRO,DTEXERCICIO,DTLOTACAO) VALUES (1,17,1,300,1,@d,@d)", New With {.d = New Date(2020, 1, 10)})
        Executa("INSERT INTO LOTACAOAGP (CODEMP,CODFIRMA,CHAPA,FUNCAO,TPREGISTRO,DTEXERCICIO,DTLOTACAO) VALUES (1,17,2,300,1,@d,@d)", New With {.d = New Date(2021, 2, 11)})
        ' The CSV gives people by formatted CPF and the cargo by name. ANA matches, CAIO has no
        ' lotação yet, and DANI has no lotação date and no person in the firm. BIA is left only in
        ' the firm.
        EscolheCSV("Lotação de Agentes Públicos;;;;;;;", "Município;Entidade;Nome;CPF;Data de Exercício;Data de Lotação;Cargo;Função",
            "Vila Nova;" & Entidade & ";ANA;111.222.333-44;" & d1 & ";" & d1 & ";PROFESSOR;",
            "Vila Nova;" & Entidade & ";CAIO;333.444.555-66;" & d3 & ";" & d3 & ";PROFESSOR;",
            "Vila Nova;" & Entidade & ";DANI;444.555.666-77;" & d3 & ";;PROFESSOR;")

        Dim lista As List(Of LotacaoAgentePublico) = New dbPrincipal().LerLotacaoAgentePublico()
        Assert.Equal("1/1/1/1", Contadores())

        ' CAIO's lotação is written under his chapa 3, with the cargo's code 300 and TPREGISTRO 1.
        ' The CSV date d3 becomes DTLOTACAO.
        Call New dbPrincipal().GravarLotacaoAgentePublico(lista)
        Assert.Equal("1/0/1/2", Contadores())
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM LOTACAOAGP WHERE CODFIRMA = 17 AND CHAPA = 3 AND FUNCAO = 300 AND TPREGISTRO = 1 AND DTLOTACAO = @d", New With {.d = New Date(2022, 3, 12)}))

        ' Reading again keeps the counters, so the row just written now matches CAIO's CSV row.
        Call New dbPrincipal().LerLotacaoAgentePublico()
        Assert.Equal("1/0/1/2", Contadores())
    End Sub

    <Fact>
    Public Sub LotacaoSemChapaNaoImporta()
        Prepara(5, 18)
        CargoFuncao(18, 301, "PROFESSOR", 2)
        ' EDU has no person in firm 18.
        EscolheCSV("Município;Entidade;Nome;CPF;Data de Exercício;Data de Lotação;Cargo;Função",
            "Vila Nova;" & Entidade & ";EDU;555.666.777-88;" & d1 & ";" & d1 & ";PROFESSOR;")
        Dim lista As List(Of LotacaoAgentePublico) = New dbPrincipal().LerLotacaoAgentePublico()
        Assert.Equal("0/1/0/0", Contadores())

        Call New dbPrincipal().GravarLotacaoAgentePublico(lista)
        ' Writing a lotação needs the person's chapa. Without one, the message names the agent and
        ' nothing is added to LOTACAOAGP.
        Assert.Contains(Mensagens, Function(m) m.StartsWith("Não existe chapa para o Agente Público EDU"))
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM LOTACAOAGP WHERE CODFIRMA = 18"))
    End Sub

    <Fact>
    Public Sub HistoricoDeVagasLeComparaEImporta()
        ' Sub-mode 2 of mode 3 reads the history of vacancies instead of the cargos.
        Prepara(3, 19, 2)
        CargoFuncao(19, 600, "AGENTE", 2)
        CargoFuncao(19, 601, "GUARDA", 2)
        ' Each cargo has a creation row. Only 600's row matches the CSV; 601's stays only in the
        ' firm.
        Executa("INSERT INTO HistoricoVagas (CODEMP,CODFIRMA,CODFUN,TIPOALTERACAO,ATO,DATA,DATAHISTORICO,VAGAS) VALUES (1,19,600,1,'',@d,@d,5)", New With {.d = New Date(2020, 1, 10)})
        Executa("INSERT INTO HistoricoVagas (CODEMP,CODFIRMA,CODFUN,TIPOALTERACAO,ATO,DATA,DATAHISTORICO,VAGAS) VALUES (1,19,601,1,'',@d,@d,2)", New With {.d = New Date(2021, 2, 11)})
        ' Only the header, with no title row. The first row matches the stored creation of 5
        ' vacancies. The second adds 3 vacancies to 600, with a legal basis of Lei 10/2022.
        EscolheCSV("Município;Entidade;Código do Cargo;Nome do Cargo;Alteração;Quantidade;Data;Fundamento Legal;Ato;Ano;Tipo de Norma",
            "Vila Nova;" & Entidade & ";600;AGENTE;Criação de vaga;5;" & d1 & ";Não;;;",
            "Vila Nova;" & Entidade & ";600;AGENTE;Aumento de vaga;3;" & d3 & ";Sim;10;2022;Lei")

        Dim lista As List(Of HistoricoVaga) = New dbPrincipal().HistoricoVagas()
        ' No row has an error, so the first counter is 0. The increase is Inconsistente, 601 is
        ' only in the firm, and the creation of 600 matches.
        Assert.Equal("0/1/1/1", Contadores())

        Call New dbPrincipal().GravarHistoricoVagas(lista)
        Assert.Equal("0/0/1/2", Contadores())
        ' "Aumento de vaga" is stored as TIPOALTERACAO 3, with the quantity 3 in VAGAS.
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM HistoricoVagas WHERE CODFIRMA = 19 AND CODFUN = 600 AND TIPOALTERACAO = 3 AND VAGAS = 3"))

        Call New dbPrincipal().HistoricoVagas()
        Assert.Equal("0/0/1/2", Contadores())
    End Sub

    <Fact>
    Public Sub HistoricoDeVagasComCelulaVaziaNaoGravaEContinuaLegivel()
        ' Firm 25 is set up like firm 19, with one stored creation row for 602.
        Prepara(3, 25, 2)
        CargoFuncao(25, 602, "AGENTE", 2)
        Executa("INSERT INTO HistoricoVagas (CODEMP,CODFIRMA,CODFUN,TIPOALTERACAO,ATO,DATA,DATAHISTORICO,VAGAS) VALUES (1,25,602,1,'',@d,@d,5)", New With {.d = New Date(2020, 1, 10)})
        ' Here the increase says "Não" for the legal basis, with the act, year and type of norm
        ' empty.
        EscolheCSV("Município;Entidade;Código do Cargo;Nome do Cargo;Alteração;Quantidade;Data;Fundamento Legal;Ato;Ano;Tipo de Norma",
            "Vila Nova;" & Entidade & ";602;AGENTE;Criação de vaga;5;" & d1 & ";Não;;;",
            "Vila Nova;" & Entidade & ";602;AGENTE;Aumento de vaga;3;" & d3 & ";Não;;;")

        Dim lista As List(Of HistoricoVaga) = New dbPrincipal().HistoricoVagas()
        Call New dbPrincipal().GravarHistoricoVagas(lista)
        ' Writing that row fails. The only message is "Erro ao salvar!", and the firm still has
        ' just its one history row.
        Assert.Equal({"Erro ao salvar!"}, Mensagens)
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM HistoricoVagas WHERE CODFIRMA = 25"))

        ' Reading afterwards still works, and still shows the increase as Inconsistente beside the
        ' match: 0/1/0/1.
        Call New dbPrincipal().HistoricoVagas()
        Assert.Equal("0/1/0/1", Contadores())
    End Sub

    <Fact>
    Public Sub HistoricoDeVagasComDataOuFundamentoVazioLeTodasAsLinhas()
        ' Firm 57 has no cargo and no history at all.
        Prepara(3, 57, 2)
        ' One row lacks the date and the other lacks the Fundamento Legal. Neither is reported as
        ' an error, so both read as Inconsistente with no message.
        EscolheCSV("Município;Entidade;Código do Cargo;Nome do Cargo;Alteração;Quantidade;Data;Fundamento Legal;Ato;Ano;Tipo de Norma",
            "Vila Nova;" & Entidade & ";603;AGENTE;Criação de vaga;5;;Não;;;",
            "Vila Nova;" & Entidade & ";603;AGENTE;Aumento de vaga;3;" & d3 & ";;;;")

        Call New dbPrincipal().HistoricoVagas()
        Assert.Empty(Mensagens)
        Assert.Equal("0/2/0/0", Contadores())
    End Sub

    <Fact>
    Public Sub HistoricoDeLotacaoLeComparaEImporta()
        Prepara(5, 20, 2)
        ' Firm 20's TbAudesp row carries the same Entidade as the CSV rows. Firm 56 below gets the
        ' same row.
        Executa("INSERT INTO TbAudesp (CODEMP,CodFirma,Codigo,NomeEntidade,TipoEntidade,CadastroEntidade,GeraFirma,GeraFirmaVerba) VALUES (1,20,6291,@e,1,12345,0,0)", New With {.e = Entidade})
        CargoFuncao(20, 700, "PROFESSOR", 2)
        Funcionario(20, 1, "ANA", "11122233344", funcao:=700)
        Funcionario(20, 2, "BIA", "22233344455", funcao:=700)
        Funcionario(20, 3, "CAIO", "33344455566", funcao:=700)
        ' ANA and BIA get history rows (TPREGISTRO 2, SITUACAO 1); CAIO gets none.
        Executa("INSERT INTO LOTACAOAGP (CODEMP,CODFIRMA,CHAPA,FUNCAO,TPREGISTRO,DTEXERCICIO,DTLOTACAO,DTHISTORICO,SITUACAO) VALUES (1,20,1,700,2,@d,@d,@d,1)", New With {.d = New Date(2020, 1, 10)})
        Executa("INSERT INTO LOTACAOAGP (CODEMP,CODFIRMA,CHAPA,FUNCAO,TPREGISTRO,DTEXERCICIO,DTLOTACAO,DTHISTORICO,SITUACAO) VALUES (1,20,2,700,2,@d,@d,@d,1)", New With {.d = New Date(2021, 2, 11)})
        ' ANA's history matches on dates and "Ativo". CAIO's is new, and BIA's is left only in the
        ' firm, giving 0/1/1/1.
        EscolheCSV("Município;Entidade;Nome;CPF;Data de Exercício;Data de Lotação;Cargo;Função;Data;Situação",
            "Vila Nova;" & Entidade & ";ANA;111.222.333-44;" & d1 & ";" & d1 & ";PROFESSOR;;" & d1 & ";Ativo",
            "Vila Nova;" & Entidade & ";CAIO;333.444.555-66;" & d3 & ";" & d3 & ";PROFESSOR;;" & d3 & ";Ativo")

        Dim lista As List(Of HistoricoLotacao) = New dbPrincipal().HistoricoAgentePublico()
        Assert.Equal("0/1/1/1", Contadores())

        Call New dbPrincipal().GravarHistoricoAgentePublico(lista)
        Assert.Equal("0/0/1/2", Contadores())
        ' CAIO's history is written with TPREGISTRO 2, apart from the TPREGISTRO 1 lotações of the
        ' lotação tests.
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM LOTACAOAGP WHERE CODFIRMA = 20 AND CHAPA = 3 AND FUNCAO = 700 AND TPREGISTRO = 2"))
    End Sub

    <Fact>
    Public Sub HistoricoDeLotacaoComDataVaziaLeTodasAsLinhas()
        Prepara(5, 56, 2)
        Executa("INSERT INTO TbAudesp (CODEMP,CodFirma,Codigo,NomeEntidade,TipoEntidade,CadastroEntidade,GeraFirma,GeraFirmaVerba) VALUES (1,56,6291,@e,1,12345,0,0)", New With {.e = Entidade})
        ' ANA's Data cell is empty. Firm 56 has no people, and both rows still read as
        ' Inconsistente with no message.
        EscolheCSV("Município;Entidade;Nome;CPF;Data de Exercício;Data de Lotação;Cargo;Função;Data;Situação",
            "Vila Nova;" & Entidade & ";ANA;111.222.333-44;" & d1 & ";" & d1 & ";PROFESSOR;;;Ativo",
            "Vila Nova;" & Entidade & ";BIA;222.333.444-55;" & d2 & ";" & d2 & ";PROFESSOR;;" & d2 & ";Ativo")

        Call New dbPrincipal().HistoricoAgentePublico()
        Assert.Empty(Mensagens)
        Assert.Equal("0/2/0/0", Contadores())
    End Sub

    <Fact>
    Public Sub QuadroPessoalLeAsVagasDaFirma()
        Prepara(6, 21)
        ' With SemCSV set, this mode reads only the firm's own tables.
        CadSis.SemCSV = True
        ' PROFESSOR has 10 vacancies and three people. VIGIA has no VAGAS, which turns into the
        ' dtErro row "Quantidade de Vagas".
        CargoFuncao(21, 800, "PROFESSOR", 2, "9800", 10)
        CargoFuncao(21, 801, "VIGIA", 2)
        Funcionario(21, 1, "ANA", "1", funcao:=800)
        Funcionario(21, 2, "BIA", "2", funcao:=800)
        ' CAIO has ATIVID 1. Cargo 800 counts 2 filled vacancies, not 3, so CAIO does not count as
        ' filling one.
        Funcionario(21, 3, "CAIO", "3", ativid:=1, funcao:=800)
        Tela.agruparFirmasCheckBox.Checked = False

        ' Ler Base de Dados: no file is asked for in this mode.
        Clica(Tela.LerCSVButton)
        Assert.Equal("1/0/1/0", Contadores())
        Assert.True(Tela.ImprimirButton.Enabled)
        Dim professor As QuadroPessoal = CType(Tela.CSVGridControl.DataSource, List(Of QuadroPessoal)).Single(Function(x) x.CodigoCargo = 800)
        ' Vacancies not filled are the total minus the filled ones: 10 − 2 = 8.
        Assert.Equal({10, 2, 8}, {professor.VagasTotal, professor.VagasProvidas, professor.VagasNaoProvidas})
        Assert.Equal("Quantidade de Vagas", CadSis.dtErro.Rows(0)("Erro"))
    End Sub

    <Fact>
    Public Sub QuadroPessoalAgrupaAsFirmasPeloCodigoTCE()
        Prepara(6, 22)
        CadSis.SemCSV = True
        CargoFuncao(22, 810, "PROFESSOR", 2, "9810", 10)
        ' Firms 22 and 23 each have a cargo with CodigoTCE 9810, under different codes (810, 910).
        CargoFuncao(23, 910, "PROFESSOR", 2, "9810", 5)
        Funcionario(22, 1, "ANA", "1", funcao:=810)
        Funcionario(23, 1, "BIA", "2", funcao:=910)

        ' The last argument asks for grouping, so the cargos sharing a TCE code merge into one
        ' row. Vacancies add up to 10 + 5 = 15, filled ones to 1 + 1 = 2, which leaves 13 not
        ' filled.
        Dim lista As List(Of QuadroPessoal) = New dbPrincipal().QuadroPessoal(Tela.OpenFileDialog1, "", True)
        Dim professor As QuadroPessoal = lista.Single(Function(x) x.CodigoTCE = "9810")
        Assert.Equal({15, 2, 13}, {professor.VagasTotal, professor.VagasProvidas, professor.VagasNaoProvidas})
    End Sub

    <Fact>
    Public Sub AbasDosModos3e5TrocamOSubModoEAGrade()
        Prepara(3, 24)
        ' The second tab switches to sub-mode 2. It also puts the history grid ahead of the CSV
        ' grid in Panel2's child order and shows the waiting text for the history CSV.
        Clica(Tela.TxtModo2)
        Assert.Equal(2, CadSis.SubModo)
        Assert.True(Tela.Panel2.Controls.GetChildIndex(Tela.HistoricoGridControl) < Tela.Panel2.Controls.GetChildIndex(Tela.CSVGridControl))
        Assert.Equal("Aguardando a leitura do CSV de Histórico de Vagas!", Tela.lblTexto.Text)

        ' Panel3 brings back sub-mode 1 and reverses that order.
        Clica(Tela.Panel3)
        Assert.Equal(1, CadSis.SubModo)
        Assert.True(Tela.Panel2.Controls.GetChildIndex(Tela.CSVGridControl) < Tela.Panel2.Controls.GetChildIndex(Tela.HistoricoGridControl))
    End Sub

End Class
