Imports Dapper

''' <summary>
''' Totals of the monthly summary of the ordinary payroll. Each total sums the items of one
''' classification (AFPAI03.CODTAB) in the monthly, 13th and termination tables (AFPAI12, AFPAI16
''' and AFPAI20) of one movement. The social security totals, to the general regime (Geral) and to
''' the entity's own regime (Proprio), are split by the political office of the person's function
''' (AFPAI06.CargoPolitico). A total without items, or a failed query, returns Nothing, which the
''' caller shows as zero.
''' </summary>
Public Class ResumoFolhaOrdinariaBusiness
    Inherits Connection

    ' Classificações (CodigoTabela) dos itens somados no resumo.
    Const CodTabPrevidenciaGeral As Integer = 20
    Const CodTabPrevidenciaPropria As Integer = 21
    Const CodTabFGTS As Integer = 22

    Const Politico As String = " AND ISNULL(A6.CargoPolitico, 0) > 0"
    Const NaoPolitico As String = " AND ISNULL(A6.CargoPolitico, 0) = 0"

    ''' <summary>
    ''' The caller's sql fragment (" AND codFirma = n ", or empty for every firm) chooses the firms;
    ''' every other total is of the session firm.
    ''' </summary>
    Public Function ValorFGTS(sql As String) As String
        Return Soma(CodTabFGTS, "", CadSis.Movimento, sql)
    End Function

    Public Function ValorGeralPolitico() As String
        Return Soma(CodTabPrevidenciaGeral, Politico, CadSis.Movimento)
    End Function

    Public Function ValorProprioPolitico() As String
        Return Soma(CodTabPrevidenciaPropria, Politico, CadSis.Movimento)
    End Function

    Public Function ValorGeralNaoPolitico() As String
        Return Soma(CodTabPrevidenciaGeral, NaoPolitico, CadSis.Movimento)
    End Function

    Public Function ValorProprioNaoPolitico() As String
        Return Soma(CodTabPrevidenciaPropria, NaoPolitico, CadSis.Movimento)
    End Function

    ' The Relatorio variants total the movement given instead of the session's. The calculation
    ' type only names the row: the movement number alone selects the items.
    Public Function ValorFGTSRelatorio(idTipoCalculo As Object, movto As Object) As String
        Return Soma(CodTabFGTS, "", movto)
    End Function

    Public Function ValorGeralPoliticoRelatorio(idTipoCalculo As Object, movto As Object) As String
        Return Soma(CodTabPrevidenciaGeral, Politico, movto)
    End Function

    Public Function ValorProprioPoliticoRelatorio(idTipoCalculo As Object, movto As Object) As String
        Return Soma(CodTabPrevidenciaPropria, Politico, movto)
    End Function

    Public Function ValorGeralNaoPoliticoRelatorio(idTipoCalculo As Object, movto As Object) As String
        Return Soma(CodTabPrevidenciaGeral, NaoPolitico, movto)
    End Function

    Public Function ValorProprioNaoPoliticoRelatorio(idTipoCalculo As Object, movto As Object) As String
        Return Soma(CodTabPrevidenciaPropria, NaoPolitico, movto)
    End Function

    ''' <summary>
    ''' Adds the three tables' sums, each queried apart. Without a sql fragment only the session
    ''' firm is summed. The result has four decimals in the current culture, like the caller's
    ''' FormatNumber(0, 4) for a missing FGTS total.
    ''' </summary>
    Private Function Soma(codTab As Integer, filtroCargo As String, movto As Integer, Optional sql As String = Nothing) As String
        Try
            Dim filtroFirma As String = If(sql Is Nothing, " AND A.CODFIRMA = @CodFirma", Replace(sql, "codFirma", "A.codFirma"))
            Dim total As Decimal? = Nothing
            For Each tabela In {"AFPAI12", "AFPAI16", "AFPAI20"}
                Dim valor = Dapper.SqlMapper.Query(Of Decimal?)(banco, "SELECT SUM(A.VALVENDES) FROM " & tabela & " A INNER JOIN AFPAI03 A3 ON A3.CODEMP = A.CODEMP AND A3.CODFIRMA = A.CODFIRMA AND A3.ANO = A.ANO AND A3.MES = A.MES AND A3.CODVENDES = A.CODVENDES INNER JOIN AFPAI07 A7 ON A7.CODEMP = A.CODEMP AND A7.CODFIRMA = A.CODFIRMA AND A7.ANO = A.ANO AND A7.MES = A.MES AND A7.CHAPA = A.CHAPA INNER JOIN AFPAI06 A6 ON A6.CODEMP = A7.CODEMP AND A6.CODFIRMA = A7.CODFIRMA AND A6.ANO = A7.ANO AND A6.MES = A7.MES AND A6.CODFUN = A7.CGFUNCAO WHERE A.CODEMP = @CodEmp" & filtroFirma & " AND A.ANO = @Ano AND A.MES = @Mes AND A.MOVTO = @Movto AND A3.CODTAB = @CodTab" & filtroCargo, New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Movto = movto, .CodTab = codTab}).SingleOrDefault
                If valor.HasValue Then total = total.GetValueOrDefault + valor.Value
            Next
            If total.HasValue Then Return FormatNumber(total.Value, 4)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Binds the summary rows to the main grid. Movement and calculation type only mean something
    ''' in the rows per movement, where Descricao names them.
    ''' </summary>
    Public Shared Sub ArrumaGrid(resumoFolhaOrdinariaList As List(Of ResumoFolhaOrdinaria))
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()
        MdiPrincipal.CSVGridControl.DataSource = resumoFolhaOrdinariaList

        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True

        For Each coluna In {({"Descricao", "Movimento", 200}), ({"ValorFGTS", "FGTS", 120}),
                            ({"ValorGeralPolitico", "Previdência Geral Agentes Políticos", 200}),
                            ({"ValorProprioPolitico", "Previdência Própria Agentes Políticos", 200}),
                            ({"ValorGeralNaoPolitico", "Previdência Geral Demais Agentes", 200}),
                            ({"ValorProprioNaoPolitico", "Previdência Própria Demais Agentes", 200})}
            MdiPrincipal.CSVGridView.Columns(coluna(0)).Caption = coluna(1)
            MdiPrincipal.CSVGridView.Columns(coluna(0)).Width = coluna(2)
            MdiPrincipal.CSVGridView.Columns(coluna(0)).OptionsColumn.AllowEdit = False
            MdiPrincipal.CSVGridView.Columns(coluna(0)).OptionsColumn.AllowMove = False
        Next

        MdiPrincipal.CSVGridView.Columns("Movto").Visible = False
        MdiPrincipal.CSVGridView.Columns("TipoCalculo").Visible = False
        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Visible = False
    End Sub

End Class
