''' <summary>
''' The ordinary payroll reads the same tables as the supplementary one: AFPAI12 (monthly),
''' AFPAI20 (termination) and their items of the session movement, CadSis.Movimento. So every
''' query is inherited from FolhaSuplementarBusiness, and only the grid and the lotação lookup
''' that VerificaFolhaOrdinaria calls with the firm filter are written here.
''' </summary>
Public Class FolhaOrdinariaBusiness
    Inherits FolhaSuplementarBusiness

    ''' <summary>
    ''' The lotação row is looked up by the record's own firm, which the firm filter already
    ''' chose, so the sql fragment adds nothing to this query.
    ''' </summary>
    Public Overloads Function VerificaLotacao(funcionario As Funcionario, Funcao As Integer, sql As String)
        Return VerificaLotacao(funcionario, Funcao)
    End Function

    ''' <summary>
    ''' Rebinds the grid to the list, ordered by Status and Codigo, and shows the columns of the
    ''' ordinary payroll. Every name used below must exist as a property of FolhaOrdinaria.
    ''' </summary>
    Public Overloads Shared Sub ArrumaGrid(folhaOrdinariaList As List(Of FolhaOrdinaria))

        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()
        MdiPrincipal.CSVGridControl.DataSource = folhaOrdinariaList.OrderBy(Function(x) x.Status).ThenBy(Function(x) x.Codigo).ToList

        MdiPrincipal.CSVGridView.Columns.Item("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns.Item("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.FixedWidth = True

        ' Columns shown, with their captions and widths.
        For Each coluna In {({"Codigo", "Código", 100}), ({"CPF", "CPF", 150}), ({"Nome", "Nome", 350}),
                            ({"Cargo", "Cargo", 100}), ({"CargoPolitico", "Cargo Político", 100}),
                            ({"FuncaoGoverno", "Função Governo", 100}), ({"Funcao", "Função", 100}),
                            ({"RegimeJuridico", "Regime Jurídico", 100}), ({"Vencimento", "Vencimento", 100}),
                            ({"Desconto", "Desconto", 100}), ({"Liquido", "Liquido", 100}),
                            ({"Pensionista", "Pensionista", 100}), ({"Apo", "Aposentado", 100})}
            MdiPrincipal.CSVGridView.Columns.Item(coluna(0)).Caption = coluna(1)
            MdiPrincipal.CSVGridView.Columns.Item(coluna(0)).Width = coluna(2)
            MdiPrincipal.CSVGridView.Columns.Item(coluna(0)).OptionsColumn.AllowEdit = False
            MdiPrincipal.CSVGridView.Columns.Item(coluna(0)).OptionsColumn.AllowMove = False
        Next

        ' The rest stays bound for the XML and the reports, but hidden.
        For Each coluna In {"CodFirma", "CodigoMunicipioFuncao", "CodigoEntidadeFuncao", "Estagiario", "OutraOcupacao",
                            "Ativid", "Situacao", "AcimaTeto", "ProcessoJudicial", "Valor", "Especie", "TipoVerba",
                            "DataNascimento", "Qualificacao", "Outra", "Descricao", "Especificar", "PensaoJudicial",
                            "TipoCadastroFuncao", "TipoOutraOcupacao", "Tipo", "Status", "StatusDescricao", "CodigoTCE",
                            "QuantidadeHorasExtras", "QuantidadeDiasFerias", "QuantidadeDiasLicencaPremio"}
            MdiPrincipal.CSVGridView.Columns.Item(coluna).Visible = False
        Next
    End Sub

End Class
