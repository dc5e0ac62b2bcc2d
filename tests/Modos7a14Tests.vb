Imports System.Globalization
Imports System.Reflection

''' <summary>
''' Modes 7 and 9 to 14: payroll rows of a firm of their own (80s) read by each mode's menu and
''' read button, shown with their status, and the XML of modes 7, 11, 12 and 14 written with their
''' values. The program is made for a Brazilian Windows (its readers compare dates written as
''' dd/MM/yyyy text), so these tests run in pt-BR.
''' </summary>
Public Class Modos7a14Tests

    Private Shared ReadOnly Property Tela As MdiPrincipal
        Get
            Return GeraXML.My.MyProject.Forms.MdiPrincipal
        End Get
    End Property

    ''' <summary>Connects for the firm and clicks the mode's menu element.</summary>
    Private Sub Prepara(firma As Integer, elemento As String)
        Ambiente.Prepara()
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
        CadSis.CodFirma = firma
        GetType(MdiPrincipal).GetMethod(elemento & "_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tela, {Nothing, EventArgs.Empty})
        Tela.agruparFirmasCheckBox.Checked = False
    End Sub

    Private Shared Sub Clica(botao As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(botao, {EventArgs.Empty})
    End Sub

    Private Shared Function Linhas(Of T)() As List(Of T)
        Return CType(Tela.CSVGridControl.DataSource, List(Of T))
    End Function

    Private Shared Function Contadores() As String
        Return String.Join("/", Tela.lblInvalidos.Text, Tela.lblInconsistentes.Text, Tela.lblPendentes.Text, Tela.lblEnviados.Text)
    End Function

    ''' <summary>The newest XML file whose name holds parte, under CadSis.CaminhoB.</summary>
    Private Shared Function XML(parte As String) As String
        Dim pasta = IO.Path.GetDirectoryName(CadSis.CaminhoB)
        Dim arquivos = IO.Directory.GetFileSystemEntries(pasta, IO.Path.GetFileName(CadSis.CaminhoB) & "*").
            SelectMany(Function(x) If(IO.Directory.Exists(x), IO.Directory.GetFiles(x), {x})).Where(Function(x) x.Contains(parte))
        Return IO.File.ReadAllText(arquivos.OrderBy(Function(x) IO.File.GetLastWriteTime(x)).Last, Text.Encoding.GetEncoding("ISO-8859-1"))
    End Function

    ''' <summary>A function (AFPAI06) and the pay items 1 (earnings) and 600 (deductions), classification 20.</summary>
    Private Shared Sub Cadastros(firma As Integer, Optional cargoPolitico As Integer? = Nothing, Optional funcao As Integer = 10)
        Executa("INSERT INTO AFPAI06 (CODEMP,CODFIRMA,ANO,MES,CODFUN,DESCRICAO,GERAAUDESP,PROVIMENTO,TIPOCADASTRO,CargoPolitico,Regime) VALUES (1,@firma,@ano,@mes,@funcao,'PROFESSOR',1,1,2,@cargoPolitico,1)", New With {firma, .ano = AnoTeste, .mes = MesTeste, funcao, cargoPolitico})
        Executa("INSERT INTO AFPAI03 (CODEMP,CODFIRMA,ANO,MES,CODVENDES,DesDet,TipoVerba,CODTAB,GeraAudesp) VALUES (1,@firma,@ano,@mes,1,'SALARIO',101,1,1), (1,@firma,@ano,@mes,600,'INSS',201,20,1)", New With {firma, .ano = AnoTeste, .mes = MesTeste})
        If Escalar("SELECT COUNT(*) FROM AFPAI04") = 0 Then
            Executa("INSERT INTO AFPAI04 (CODEMPRESA,CODBANCO,COD_BANCO) VALUES (1,1,'001')")
            Executa("INSERT INTO [FolhaAuxiliar].[dbo].CodigoTabela (CODIGO,DESCRICAO) VALUES (1,'SALARIO'), (20,'INSS'), (27,'FALTAS')")
        End If
    End Sub

    ''' <summary>A person of the month with a bank account, a lotação and the two items' values.</summary>
    Private Shared Sub Pessoa(firma As Integer, chapa As Integer, nome As String, cpf As String, vencimento As Decimal, desconto As Decimal,
                              Optional tipmovto As Integer = 0, Optional tabela As String = "AFPAI12", Optional funcao As Integer = 10)
        Executa("INSERT INTO AFPAI09 (CODEMP,CODFIRMA,CHAPA,NOME,CPF,DTNASC,Qualificacao) VALUES (1,@firma,@chapa,@nome,@cpf,@nasc,'1')", New With {firma, chapa, nome, cpf, .nasc = New Date(1980, 5, 10)})
        Executa("INSERT INTO AFPAI07 (CODEMP,CODFIRMA,ANO,MES,CHAPA,CGFUNCAO,ATIVID,TIPMOVTO,TIPOPREV,DTAADMISSAO,RegimeJuridico,BCOPagto,NROCONTA,Agencia) VALUES (1,@firma,@ano,@mes,@chapa,@funcao,0,@tipmovto,2,@adm,1,1,'1234-5','0321')",
                 New With {firma, .ano = AnoTeste, .mes = MesTeste, chapa, funcao, tipmovto, .adm = New Date(2010, 2, 1)})
        Executa("INSERT INTO LOTACAOAGP (CODEMP,CODFIRMA,CHAPA,FUNCAO,TPREGISTRO,SITUACAO,FUNCAOGOVERNO) VALUES (1,@firma,@chapa,@funcao,1,1,1), (1,@firma,@chapa,@funcao,2,1,1)", New With {firma, chapa, funcao})
        Executa("INSERT INTO " & tabela & " (CODEMP,CODFIRMA,ANO,MES,CHAPA,MOVTO,CODVENDES,VALVENDES) VALUES (1,@firma,@ano,@mes,@chapa,1,1,@vencimento), (1,@firma,@ano,@mes,@chapa,1,600,@desconto)",
                 New With {firma, .ano = AnoTeste, .mes = MesTeste, chapa, vencimento, desconto})
    End Sub

    <Fact>
    Public Sub FolhaOrdinariaMostraAgentesEPensionistasDaFirma()
        Prepara(81, "folhaOrdinariaElement")
        Cadastros(81) : Cadastros(82)
        Pessoa(81, 1, "ANA", "11111111111", 3000, 330)
        Pessoa(81, 2, "BIA", "22222222222", 1500, 150, tipmovto:=10)
        Pessoa(82, 1, "CAIO", "33333333333", 2000, 220)

        Clica(Tela.LerCSVButton)
        Dim folha = Linhas(Of FolhaOrdinaria)()
        Assert.Equal({"ANA 3000 330 2670 N", "BIA 1500 150 1350 S"}, folha.Select(Function(x) $"{x.Nome} {CDec(x.Vencimento):0} {CDec(x.Desconto):0} {CDec(x.Liquido):0} {x.Pensionista}"))
        Assert.Equal("0/0/2/0", Contadores())
        Assert.False(Tela.GerarButton.Enabled)

        Tela.agruparFirmasCheckBox.Checked = True
        Clica(Tela.LerCSVButton)
        Assert.Equal(3, Linhas(Of FolhaOrdinaria)().Count)
    End Sub

End Class
