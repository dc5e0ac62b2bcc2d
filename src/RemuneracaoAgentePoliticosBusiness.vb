Imports Dapper

''' <summary>
''' Reads the political agents of the session firm (the function's AFPAI06.CargoPolitico: 1
''' Prefeito, 2 Vice-Prefeito, 3 Secretário, 4 Presidente da Câmara, 5 Vereador, 6 Gestor and 7
''' Dirigente) in the session month, and their items of the year for the Remuneração report.
''' </summary>
Public Class RemuneracaoAgentePoliticosBusiness
    Inherits Connection

    ''' <summary>
    ''' The TbAudesp row of the session firm (TipoEntidade: 1 Prefeitura, 2 Câmara, 3 Instituto),
    ''' or Nothing.
    ''' </summary>
    Public Function VerificaAudesp()
        Try
            Return Dapper.SqlMapper.Query(banco, "Select TipoEntidade, Codigo from TbAudesp where codemp = @CodEmp and codfirma = @CodFirma", New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma}).FirstOrDefault
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The items of the month classified as absences (CODTAB 27 - Faltas).
    ''' </summary>
    Public Function VerificaItem() As List(Of Integer)
        Try
            Return Dapper.SqlMapper.Query(Of Integer)(banco, "Select CODVENDES from AFPAI03 where codemp = @CodEmp and codfirma = @CodFirma and ano = @Ano and mes = @Mes and CODTAB = 27", New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).ToList
        Catch ex As Exception
            MsgBox("Erro ao verificar os itens de faltas!", MsgBoxStyle.Critical)
        End Try
        Return New List(Of Integer)
    End Function

    Public Function CargoPolitico1() As List(Of Funcionario)
        Return AgentesPoliticos("1")
    End Function

    Public Function CargoPolitico2() As List(Of Funcionario)
        Return AgentesPoliticos("2")
    End Function

    Public Function CargoPolitico3() As List(Of Funcionario)
        Return AgentesPoliticos("3")
    End Function

    Public Function CargoPolitico4() As List(Of Funcionario)
        Return AgentesPoliticos("4")
    End Function

    Public Function CargoPolitico5() As List(Of Funcionario)
        Return AgentesPoliticos("5")
    End Function

    ''' <summary>
    ''' The director of an institute holds office 6 (Gestor) or 7 (Dirigente).
    ''' </summary>
    Public Function CargoPolitico7() As List(Of Funcionario)
        Return AgentesPoliticos("6, 7")
    End Function

    ''' <summary>
    ''' Every political agent of a Prefeitura, of a Câmara and of an Instituto (Iprem).
    ''' </summary>
    Public Function Prefeitura() As List(Of Funcionario)
        Return AgentesPoliticos("1, 2, 3")
    End Function

    Public Function Camara() As List(Of Funcionario)
        Return AgentesPoliticos("4, 5")
    End Function

    Public Function Iprem() As List(Of Funcionario)
        Return AgentesPoliticos("6, 7")
    End Function

    ''' <summary>
    ''' The session month's employees, not dismissed (ATIVID 1), whose function holds one of the
    ''' offices listed in cargos (a fixed list such as "1, 2, 3") and is exported to AUDESP. On a
    ''' failure the list is empty.
    ''' </summary>
    Private Function AgentesPoliticos(cargos As String) As List(Of Funcionario)
        Try
            Return Dapper.SqlMapper.Query(Of Funcionario)(banco, "SELECT A7.CHAPA AS CODIGO, A9.CPF, A9.NOME, A7.CODFIRMA, A6.CargoPolitico, A7.MotivoRenuncia FROM AFPAI07 A7 INNER JOIN AFPAI09 A9 ON A9.CODEMP = A7.CODEMP AND A9.CODFIRMA = A7.CODFIRMA AND A9.CHAPA = A7.CHAPA INNER JOIN AFPAI06 A6 ON A6.CODEMP = A7.CODEMP AND A6.CODFIRMA = A7.CODFIRMA AND A6.ANO = A7.ANO AND A6.MES = A7.MES AND A6.CODFUN = A7.CGFUNCAO WHERE A7.CODEMP = @CodEmp AND A7.CODFIRMA = @CodFirma AND A7.ANO = @Ano AND A7.MES = @Mes AND A7.ATIVID <> 1 AND A6.GeraAudesp = 1 AND A6.CargoPolitico IN (" & cargos & ") ORDER BY A6.CargoPolitico, A7.CHAPA", New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).ToList
        Catch ex As Exception
            MsgBox("Erro ao verificar os agentes políticos!", MsgBoxStyle.Critical)
        End Try
        Return New List(Of Funcionario)
    End Function

    ''' <summary>
    ''' The agent's monthly items (AFPAI12) of the given month of the session year, every movement,
    ''' as rows with CODVENDES, VALVENDES and CODTAB.
    ''' </summary>
    Public Function Busca_Valores(codigo As Object, mes As Integer) As IEnumerable(Of Object)
        Return Itens("AFPAI12", codigo, mes)
    End Function

    ''' <summary>
    ''' The agent's 13th salary items (AFPAI16) of the session year.
    ''' </summary>
    Public Function Busca_Valores_13(codigo As Object) As IEnumerable(Of Object)
        Return Itens("AFPAI16", codigo, Nothing)
    End Function

    ''' <summary>
    ''' The extra payment of the year: the earnings (codes below 500) of the agent's termination
    ''' items (AFPAI20), or Nothing when there are none.
    ''' </summary>
    Public Function Busca_Valores_14(codigo As Object) As Decimal?
        Try
            Return Dapper.SqlMapper.Query(Of Decimal?)(banco, "SELECT SUM(A.VALVENDES) FROM AFPAI20 A INNER JOIN AFPAI03 A3 ON A3.CODEMP = A.CODEMP AND A3.CODFIRMA = A.CODFIRMA AND A3.ANO = A.ANO AND A3.MES = A.MES AND A3.CODVENDES = A.CODVENDES WHERE A.CODEMP = @CodEmp AND A.CODFIRMA = @CodFirma AND A.ANO = @Ano AND A.CHAPA = @Chapa AND A.CODVENDES < 500 AND A3.GeraAudesp = 1", New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Chapa = codigo}).SingleOrDefault
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Without a month, the items of every month of the year.
    ''' </summary>
    Private Function Itens(tabela As String, codigo As Object, mes As Integer?) As IEnumerable(Of Object)
        Try
            Return Dapper.SqlMapper.Query(banco, "SELECT A.CODVENDES, A.VALVENDES, A3.CODTAB FROM " & tabela & " A INNER JOIN AFPAI03 A3 ON A3.CODEMP = A.CODEMP AND A3.CODFIRMA = A.CODFIRMA AND A3.ANO = A.ANO AND A3.MES = A.MES AND A3.CODVENDES = A.CODVENDES WHERE A.CODEMP = @CodEmp AND A.CODFIRMA = @CodFirma AND A.ANO = @Ano AND A.CHAPA = @Chapa AND A3.GeraAudesp = 1" & If(mes.HasValue, " AND A.MES = @Mes", ""), New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = mes, .Chapa = codigo}).ToList
        Catch ex As Exception
            MsgBox("Erro ao buscar os valores do agente político!", MsgBoxStyle.Critical)
        End Try
        Return New List(Of Object)
    End Function

    ''' <summary>
    ''' Binds the 14 rows per agent to the main grid, ordered by CPF and month.
    ''' </summary>
    Public Shared Sub ArrumaGrid(remuneracaoList As List(Of RemuneracaoAgentePoliticos))
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()
        MdiPrincipal.CSVGridControl.DataSource = remuneracaoList.OrderBy(Function(x) x.CPF).ThenBy(Function(x) CInt(x.Mes)).ToList

        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True

        For Each coluna In {({"CPF", "CPF", 150}), ({"Cargo", "Cargo Político", 100}), ({"Mes", "Mês", 60}),
                            ({"RemuneracaoBruta", "Remuneração Bruta", 150}), ({"DeducoesFaltas", "Deduções Faltas", 150}),
                            ({"OutrasDeducoes", "Outras Deduções", 150}), ({"RemuneracaoLiquida", "Remuneração Líquida", 150}),
                            ({"Motivo", "Motivo", 80})}
            MdiPrincipal.CSVGridView.Columns(coluna(0)).Caption = coluna(1)
            MdiPrincipal.CSVGridView.Columns(coluna(0)).Width = coluna(2)
            MdiPrincipal.CSVGridView.Columns(coluna(0)).OptionsColumn.AllowEdit = False
            MdiPrincipal.CSVGridView.Columns(coluna(0)).OptionsColumn.AllowMove = False
        Next

        MdiPrincipal.CSVGridView.Columns("VencimentoZerado").Visible = False
        MdiPrincipal.CSVGridView.Columns("MesRemuneracao").Visible = False
        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Visible = False
    End Sub

End Class
