' Reads supplementary-payroll data with Dapper, shows it in the main form's grid and writes it out
' as an XML file that is checked against a year-specific schema. Every query takes the company,
' year, month and movement from the shared CadSis session, and the per-person lookups add the firm
' and chapa of the record passed in. The list queries return Funcionario rows, split into agents
' and pensioners by TipMovto. The sum queries split amounts into earnings and deductions at code
' 500, and the verba queries return the detail rows, each over the monthly (AFPAI12), termination
' (AFPAI20) or thirteenth (AFPAI16) table, or over the first two combined. FolhaSuplementarXML
' takes a list of FolhaSuplementar records, checks each one and builds the whole document in
' memory, writing the file only after every record has passed. Database errors are mostly shown in
' a message box and turned into a Nothing result.
Imports System.IO
Imports System.Xml

''' <summary>
''' Every query below runs on banco. The class declares no fields, so its instance methods keep
''' nothing between calls. ArrumaGrid, FolhaSuplementarXML and the private helpers are Shared and
''' need no instance.
''' </summary>
Public Class FolhaSuplementarBusiness : Inherits Connection

    ''' <summary>
    ''' Rebinds the main form's grid to the given list and lays out its columns. The Columns.Item
    ''' lookups by name rely on the grid creating one column per public property of FolhaSuplementar
    ''' when the data source is set. Renaming a property there means renaming the matching string
    ''' here.
    ''' </summary>
    Public Shared Sub ArrumaGrid(folhaSuplementarList As List(Of FolhaSuplementar))

        ' The columns are cleared and the source is detached and refreshed before rebinding. This
        ' way the column set is rebuilt from the new list on every call instead of being carried
        ' over from the previous binding.
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()

        ' Sorts by Status, then by Codigo read as an integer, so codes 9 and 10 come out 9 then
        ' 10, where a text sort would give 10 then 9. CInt throws on a Codigo that is not numeric,
        ' and nothing here catches it. ToList makes a new list, so the caller's list keeps its own
        ' order.
        MdiPrincipal.CSVGridControl.DataSource = folhaSuplementarList.OrderBy(Function(x) x.Status).ThenBy(Function(x) CInt(x.Codigo)).ToList

        ' The Image column is a 25-pixel icon column with no caption. Every user interaction is
        ' switched off: edit, group, incremental search, move, hide, resize, sort and filter.
        MdiPrincipal.CSVGridView.Columns.Item("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns.Item("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.False
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.AllowIncrementalSearch = False
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.AllowShowHide = False
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.FixedWidth = True
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsColumn.ReadOnly = True
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsFilter.AllowAutoFilter = False
        MdiPrincipal.CSVGridView.Columns.Item("Image").OptionsFilter.AllowFilter = False

        ' Each column configured in this method is made non-editable and fixed in place (AllowEdit
        ' and AllowMove off). Visible columns also get a caption and a width.
        MdiPrincipal.CSVGridView.Columns.Item("Codigo").Caption = "Código"
        MdiPrincipal.CSVGridView.Columns.Item("Codigo").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("Codigo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Codigo").OptionsColumn.AllowMove = False

        ' Hidden columns follow one pattern: empty caption, Visible = False, still non-editable.
        ' Hiding only affects the display; the values stay on each FolhaSuplementar, and
        ' FolhaSuplementarXML reads several of them.
        MdiPrincipal.CSVGridView.Columns.Item("CodFirma").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("CodFirma").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("CodFirma").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("CodFirma").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("CodFirma").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("CPF").Caption = "CPF"
        MdiPrincipal.CSVGridView.Columns.Item("CPF").Width = 150
        MdiPrincipal.CSVGridView.Columns.Item("CPF").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("CPF").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Nome").Caption = "Nome"
        MdiPrincipal.CSVGridView.Columns.Item("Nome").Width = 350
        MdiPrincipal.CSVGridView.Columns.Item("Nome").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Nome").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Cargo").Caption = "Cargo"
        MdiPrincipal.CSVGridView.Columns.Item("Cargo").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("Cargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Cargo").OptionsColumn.AllowMove = False

        ' TipoCadastroFuncao and Funcao (further down) both carry the caption Função, so two
        ' columns show the same heading. Funcao is the one FolhaSuplementarXML writes as the cargo
        ' code.
        MdiPrincipal.CSVGridView.Columns.Item("TipoCadastroFuncao").Caption = "Função"
        MdiPrincipal.CSVGridView.Columns.Item("TipoCadastroFuncao").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("TipoCadastroFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("TipoCadastroFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("TipoOutraOcupacao").Caption = "Benefício Previdênciário"
        MdiPrincipal.CSVGridView.Columns.Item("TipoOutraOcupacao").Width = 200
        MdiPrincipal.CSVGridView.Columns.Item("TipoOutraOcupacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("TipoOutraOcupacao").OptionsColumn.AllowMove = False

        ' CodigoMunicipioFuncao and CodigoEntidadeFuncao are hidden. The XML's lotação
        ' municipality and entity come from the session, not from these fields.
        MdiPrincipal.CSVGridView.Columns.Item("CodigoMunicipioFuncao").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("CodigoMunicipioFuncao").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("CodigoMunicipioFuncao").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("CodigoMunicipioFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("CodigoMunicipioFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("CodigoEntidadeFuncao").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("CodigoEntidadeFuncao").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("CodigoEntidadeFuncao").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("CodigoEntidadeFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("CodigoEntidadeFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("CargoPolitico").Caption = "Cargo Político"
        MdiPrincipal.CSVGridView.Columns.Item("CargoPolitico").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("CargoPolitico").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("CargoPolitico").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("FuncaoGoverno").Caption = "Função Governo"
        MdiPrincipal.CSVGridView.Columns.Item("FuncaoGoverno").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("FuncaoGoverno").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("FuncaoGoverno").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Estagiario").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("Estagiario").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("Estagiario").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("Estagiario").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Estagiario").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("OutraOcupacao").Caption = "Outra Ocupação"
        MdiPrincipal.CSVGridView.Columns.Item("OutraOcupacao").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("OutraOcupacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("OutraOcupacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Funcao").Caption = "Função"
        MdiPrincipal.CSVGridView.Columns.Item("Funcao").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("Funcao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Funcao").OptionsColumn.AllowMove = False

        ' FolhaSuplementarXML requires Situacao, RegimeJuridico and AcimaTeto for every agent.
        ' Situacao and AcimaTeto are hidden here, so a blank value only surfaces as an error
        ' message while the XML is being generated.
        MdiPrincipal.CSVGridView.Columns.Item("Situacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("Situacao").Width = 70
        MdiPrincipal.CSVGridView.Columns.Item("Situacao").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("Situacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Situacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("RegimeJuridico").Caption = "Regime Jurídico"
        MdiPrincipal.CSVGridView.Columns.Item("RegimeJuridico").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("RegimeJuridico").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("RegimeJuridico").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("AcimaTeto").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("AcimaTeto").Width = 70
        MdiPrincipal.CSVGridView.Columns.Item("AcimaTeto").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("AcimaTeto").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("AcimaTeto").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("ProcessoJudicial").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("ProcessoJudicial").Width = 70
        MdiPrincipal.CSVGridView.Columns.Item("ProcessoJudicial").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("ProcessoJudicial").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("ProcessoJudicial").OptionsColumn.AllowMove = False

        ' TipoPagto, Banco, Agencia and ContaCorrente are all hidden. Even so, FolhaSuplementarXML
        ' requires the last three whenever TipoPagto parses to 1.
        MdiPrincipal.CSVGridView.Columns.Item("TipoPagto").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("TipoPagto").Width = 70
        MdiPrincipal.CSVGridView.Columns.Item("TipoPagto").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("TipoPagto").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("TipoPagto").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Banco").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("Banco").Width = 70
        MdiPrincipal.CSVGridView.Columns.Item("Banco").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("Banco").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Banco").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Agencia").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("Agencia").Width = 70
        MdiPrincipal.CSVGridView.Columns.Item("Agencia").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("Agencia").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Agencia").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("ContaCorrente").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("ContaCorrente").Width = 70
        MdiPrincipal.CSVGridView.Columns.Item("ContaCorrente").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("ContaCorrente").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("ContaCorrente").OptionsColumn.AllowMove = False

        ' Vencimento, Desconto and Liquido are written to the XML as the gross, deduction and net
        ' totals. The hidden ValorPagto and ValorPagtoOutra further down feed the paid-by-account
        ' and paid-otherwise amounts.
        MdiPrincipal.CSVGridView.Columns.Item("Vencimento").Caption = "Vencimento"
        MdiPrincipal.CSVGridView.Columns.Item("Vencimento").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("Vencimento").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Vencimento").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Desconto").Caption = "Desconto"
        MdiPrincipal.CSVGridView.Columns.Item("Desconto").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("Desconto").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Desconto").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Liquido").Caption = "Liquido"
        MdiPrincipal.CSVGridView.Columns.Item("Liquido").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("Liquido").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Liquido").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("ValorPagto").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("ValorPagto").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("ValorPagto").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("ValorPagto").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("ValorPagto").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("ValorPagtoOutra").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("ValorPagtoOutra").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("ValorPagtoOutra").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("ValorPagtoOutra").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("ValorPagtoOutra").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Valor").Caption = "Valor"
        MdiPrincipal.CSVGridView.Columns.Item("Valor").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("Valor").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Valor").OptionsColumn.AllowMove = False

        ' Especificar is hidden, but FolhaSuplementarXML requires it for pensioners whose
        ' Qualificacao is 6.
        MdiPrincipal.CSVGridView.Columns.Item("Especificar").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("Especificar").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("Especificar").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("Especificar").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Especificar").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Descricao").Caption = "Descrição"
        MdiPrincipal.CSVGridView.Columns.Item("Descricao").Width = 200
        MdiPrincipal.CSVGridView.Columns.Item("Descricao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Descricao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("TipoVerba").Caption = "Tipo Verba"
        MdiPrincipal.CSVGridView.Columns.Item("TipoVerba").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("TipoVerba").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("TipoVerba").OptionsColumn.AllowMove = False

        ' DataNascimento and Qualificacao are hidden for all rows. For every pensioner, the birth
        ' date must parse as a date and the qualification must be non-blank, or the XML run stops.
        MdiPrincipal.CSVGridView.Columns.Item("DataNascimento").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("DataNascimento").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("DataNascimento").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("DataNascimento").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("DataNascimento").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Qualificacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("Qualificacao").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("Qualificacao").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("Qualificacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Qualificacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("PensaoJudicial").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("PensaoJudicial").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("PensaoJudicial").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("PensaoJudicial").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("PensaoJudicial").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Tipo").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("Tipo").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("Tipo").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("Tipo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Tipo").OptionsColumn.AllowMove = False

        ' Pensionista stays visible because it is the field FolhaSuplementarXML uses to split the
        ' list: N or S after trimming, in any case. Any other value leaves the row out of the
        ' file.
        MdiPrincipal.CSVGridView.Columns.Item("Pensionista").Caption = "Pensionista"
        MdiPrincipal.CSVGridView.Columns.Item("Pensionista").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("Pensionista").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Pensionista").OptionsColumn.AllowMove = False

        ' Status is hidden yet is the first sort key of the binding above. Until the user sorts by
        ' a header, rows appear grouped by status.
        MdiPrincipal.CSVGridView.Columns.Item("Status").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("Status").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("Status").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Status").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("StatusDescricao").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("StatusDescricao").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("StatusDescricao").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("StatusDescricao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("StatusDescricao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Outra").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("Outra").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("Outra").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("Outra").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Outra").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns.Item("Apo").Caption = "Aposentado"
        MdiPrincipal.CSVGridView.Columns.Item("Apo").Width = 100
        MdiPrincipal.CSVGridView.Columns.Item("Apo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("Apo").OptionsColumn.AllowMove = False

        ' CodigoTCE is the last column configured. A property added to FolhaSuplementar without a
        ' block here keeps the grid's default caption, width and editability.
        MdiPrincipal.CSVGridView.Columns.Item("CodigoTCE").Caption = ""
        MdiPrincipal.CSVGridView.Columns.Item("CodigoTCE").Width = 80
        MdiPrincipal.CSVGridView.Columns.Item("CodigoTCE").Visible = False
        MdiPrincipal.CSVGridView.Columns.Item("CodigoTCE").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns.Item("CodigoTCE").OptionsColumn.AllowMove = False
    End Sub

    ''' <summary>
    ''' Returns an empty DataTable: an Image column of type Bitmap followed by string columns, with
    ''' no rows added, so callers get only the schema. Every value except the image is typed as
    ''' String, so valor holds text, not a number. ArrumaGrid does not use this table; it binds a
    ''' list of FolhaSuplementar.
    ''' </summary>
    Public Function TabelaGrid() As DataTable
        Dim legenda As New DataTable
        legenda.Columns.Add("Image", GetType(Bitmap))
        legenda.Columns.Add("CPF", GetType(String))
        legenda.Columns.Add("nome", GetType(String))
        legenda.Columns.Add("CodigoMunicipioLotacao", GetType(String))
        legenda.Columns.Add("CodigoEntidadeLotacao", GetType(String))
        legenda.Columns.Add("codvendes", GetType(String))
        legenda.Columns.Add("aposentado", GetType(String))
        legenda.Columns.Add("funcao", GetType(String))
        legenda.Columns.Add("cargopolitico", GetType(String))
        legenda.Columns.Add("cargo", GetType(String))
        legenda.Columns.Add("tipo", GetType(String))
        legenda.Columns.Add("funcaogoverno", GetType(String))
        legenda.Columns.Add("estagiario", GetType(String))
        legenda.Columns.Add("regimejuridico", GetType(String))
        legenda.Columns.Add("situacao", GetType(String))
        legenda.Columns.Add("acimaTeto", GetType(String))
        legenda.Columns.Add("numeroProcessoJudicial", GetType(String))
        legenda.Columns.Add("pensionista", GetType(String))
        legenda.Columns.Add("valor", GetType(String))
        Return legenda
    End Function
    ''' <summary>
    ''' Declared without an As clause, so the result is an Object: a positive Integer count or
    ''' Nothing. The agent is matched by the record's CodFirma and by CODIGO against chapa. The
    ''' company, year and month come from CadSis.
    ''' </summary>
    Public Function VerificaAfastamento(funcionario As Funcionario)
        Dim afastamento As Integer
        Try
            ' Counts the agent's type 1 records whose return date is in a later year, or in the
            ' current year at or after the current month. With Mes = 3, a return in any month of
            ' the next year counts, a return in month 3 or later of this year counts, and one in
            ' month 2 does not. With no such record, or on a database error (after a message), the
            ' method returns Nothing instead of a number.
            afastamento = Dapper.SqlMapper.Query(Of Integer)(banco, "Select count(*) from AFPAI99 where codemp = @CodEmp and codfirma = @CodFirma and chapa = @Chapa and Tipo = 1 and ((year(retorno) > @Ano) or (month(retorno) >= @Mes and year(Retorno) = @Ano))", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Chapa = funcionario.CODIGO, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).SingleOrDefault
            If afastamento > 0 Then Return afastamento
        Catch ex As Exception
            MsgBox("Erro ao verificar o afastamento!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up the TbAudesp row for the session's company and firm, not a record's firm. The
    ''' untyped Query gives a dynamic row whose columns are read by name, or Nothing when no row
    ''' matches. An error is swallowed without a message and also gives Nothing, so a caller cannot
    ''' tell a missing row from a failed query.
    ''' </summary>
    Public Function VerificaAudesp() As Object
        Try
            Dim audesp = Dapper.SqlMapper.Query(banco, "Select * from TbAudesp where codemp = @CodEmp and codfirma = @CodFirma", New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma}).FirstOrDefault
            Return audesp
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists agents with pay rows in A12, A20 or both, for the session period and movement. The
    ''' FULL JOIN keeps an agent found in only one table, and each ISNULL(A12.x, A20.x) takes A12's
    ''' key when present and A20's otherwise, so A7 is matched on one full key. Rows survive only if
    ''' A4 holds the payment bank, A7.Ativid is not 1 or dtdemissao falls in the session year-month,
    ''' and TipMovto is neither 6 nor 10. Those two TipMovto values are selected by the pensioner
    ''' queries instead.
    ''' </summary>
    Public Function CalculoMensalRescisorio(funcionario As Funcionario, sql As String)
        Try
            ' AnoMes is the year followed by the month padded to two digits; with Mes = 3 the
            ' month part is 03, which is the form the SQL builds from dtdemissao with RIGHT('00' +
            ' month, 2). Dapper binds each @name in the SQL to the same-named property of this
            ' object.
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Movto = CadSis.Movimento, .AnoMes = CadSis.Ano & CadSis.Mes.ToString.PadLeft(2, "0")}
            ' The caller's "sql" fragment is pasted between the CodEmp filter and the Ano filter,
            ' so it must begin with its own " AND ". Every "codFirma" in it is prefixed with the
            ' A7 alias, because several joined tables carry a column of that name and an
            ' unqualified reference would be ambiguous. The rows come back DISTINCT over the
            ' selected columns, so one agent can still appear twice if, for example, two payment
            ' banks match.
            Dim lista = Dapper.SqlMapper.Query(Of Funcionario)(banco, "SELECT DISTINCT A9.CODFIRMA, A9.CPF, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A6.Regime as RegimeJuridico, A7.FuncaoComissao, A6.Descricao, A6.GERAAUDESP, A6.PROVIMENTO, A6.CodigoTCE, A6.TIPOCADASTRO ,A7.NROCONTA AS NumeroConta, A7.Agencia, A4.COD_BANCO as Banco FROM AFPAI12 A12 FULL JOIN AFPAI20 A20 ON A12.codemp = A20.codemp AND A12.Codfirma = A20.Codfirma AND A12.ano = A20.ano AND A12.mes = A20.mes AND A12.Chapa = A20.Chapa INNER JOIN AFPAI07 A7 ON ISNULL(A12.codemp, A20.codemp) = A7.codemp AND ISNULL(A12.codfirma, A20.codfirma) = A7.codfirma AND ISNULL(A12.ano, A20.ano) = A7.ano AND ISNULL(A12.mes, A20.mes) = A7.mes AND ISNULL(A12.chapa, A20.chapa) = A7.chapa INNER JOIN AFPAI09 A9 ON A7.CODEMP = A9.CODEMP AND A7.CODFIRMA = A9.CODFIRMA AND A7.CHAPA = A9.CHAPA INNER JOIN AFPAI06 A6 ON A6.CODEMP = A7.CODEMP AND A6.CODFIRMA = A7.CODFIRMA AND A6.ANO = A7.ANO AND A6.MES = A7.MES AND A6.CODFUN = A7.CGFUNCAO INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) = @AnoMes )) AND A7.TipMovto <> 6 AND A7.TipMovto <> 10 WHERE A7.CODEMP = @CodEmp" & Replace(sql, "codFirma", "A7.codFirma") & "  AND A7.ano = @Ano AND A7.mes = @Mes AND ISNULL(A12.movto, A20.movto) = @Movto", parametros).ToList
            ' A successful query can still return an empty list; only a thrown error, already
            ' reported by message, makes the method return Nothing. Callers must handle both
            ' cases.
            Return lista
        Catch ex As Exception
            MsgBox("Erro ao consultar os funcionários!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same selection as CalculoMensalRescisorio, but limited to A12 through an inner join, so
    ''' agents with only A20 rows are left out. The caller's fragment has codFirma rewritten to
    ''' A12.codFirma. Visual Basic's Replace compares binary by default, so only that exact casing
    ''' is prefixed; CODFIRMA or codfirma passes unchanged.
    ''' </summary>
    Public Function CalculoMensal(funcionario As Funcionario, sql As String)
        Try
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Movto = CadSis.Movimento, .AnoMes = CadSis.Ano & CadSis.Mes.ToString.PadLeft(2, "0")}
            ' Dapper maps columns to Funcionario properties by name. That is why chapa is aliased
            ' CODIGO, NROCONTA NumeroConta and COD_BANCO Banco; a column with no matching property
            ' is not set.
            Dim lista = Dapper.SqlMapper.Query(Of Funcionario)(banco, "SELECT DISTINCT A9.CODFIRMA, A9.CPF, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A6.Regime as RegimeJuridico, A7.FuncaoComissao, A6.Descricao, A6.GERAAUDESP, A6.PROVIMENTO, A6.CodigoTCE, A6.TIPOCADASTRO, A7.NROCONTA AS NumeroConta, A7.Agencia, A4.COD_BANCO as Banco FROM AFPAI12 A12 INNER JOIN AFPAI07 A7 ON A12.codemp = A7.codemp AND A12.codfirma = A7.codfirma AND A12.ano = A7.ano AND A12.mes = A7.mes AND A12.Chapa = A7.Chapa INNER JOIN AFPAI09 A9 ON A9.CODEMP = A12.CODEMP AND A9.CODFIRMA = A12.CODFIRMA AND A9.CHAPA = A12.CHAPA INNER JOIN AFPAI06 A6 ON A6.CODEMP = A12.CODEMP AND A6.CODFIRMA = A12.CODFIRMA AND A6.ANO = A12.ANO AND A6.MES = A12.MES AND A6.CODFUN = A7.CGFUNCAO INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) = @AnoMes )) AND A7.TipMovto <> 6 AND A7.TipMovto <> 10 WHERE A12.codemp = @CodEmp" & Replace(sql, "codFirma", "A12.codFirma") & " AND A12.ano = @Ano AND A12.mes = @Mes AND A12.movto = @Movto", parametros).ToList
            Return lista
        Catch ex As Exception
            MsgBox("Erro ao consultar os funcionários!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Mirror of CalculoMensal over A20. The fragment's codFirma becomes A20.codFirma, and the
    ''' company, period and movement filters apply to A20's columns.
    ''' </summary>
    Public Function CalculoRescisorio(funcionario As Funcionario, sql As String)
        Try
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Movto = CadSis.Movimento, .AnoMes = CadSis.Ano & CadSis.Mes.ToString.PadLeft(2, "0")}
            Dim lista = Dapper.SqlMapper.Query(Of Funcionario)(banco, "SELECT DISTINCT A9.CODFIRMA, A9.CPF, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A6.Regime as RegimeJuridico, A7.FuncaoComissao, A6.Descricao, A6.GERAAUDESP, A6.PROVIMENTO, A6.CodigoTCE, A6.TIPOCADASTRO, A7.NROCONTA AS NumeroConta, A7.Agencia, A4.COD_BANCO as Banco FROM AFPAI20 A20 INNER JOIN AFPAI07 A7 ON A20.codemp = A7.codemp AND A20.codfirma = A7.codfirma AND A20.ano = A7.ano AND A20.mes = A7.mes AND A20.Chapa = A7.Chapa INNER JOIN AFPAI09 A9 ON A9.CODEMP = A20.CODEMP AND A9.CODFIRMA = A20.CODFIRMA AND A9.CHAPA = A20.CHAPA INNER JOIN AFPAI06 A6 ON A6.CODEMP = A20.CODEMP AND A6.CODFIRMA = A20.CODFIRMA AND A6.ANO = A20.ANO AND A6.MES = A20.MES AND A6.CODFUN = A7.CGFUNCAO INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) = @AnoMes )) AND A7.TipMovto <> 6 AND A7.TipMovto <> 10 WHERE A20.codemp = @CodEmp" & Replace(sql, "codFirma", "A20.codFirma") & " AND A20.ano = @Ano AND A20.mes = @Mes AND A20.movto = @Movto", parametros).ToList
            Return lista
        Catch ex As Exception
            MsgBox("Erro ao consultar os funcionários!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    Public Function CalculoDecimoTerceiro(funcionario As Funcionario, sql As String)
        Try
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Movto = CadSis.Movimento, .AnoMes = CadSis.Ano & CadSis.Mes.ToString.PadLeft(2, "0")}
            ' Here the RegimeJuridico alias sits at the end of the select list. Dapper maps by
            ' name, so column order has no effect on the resulting Funcionario fields.
            Dim lista = Dapper.SqlMapper.Query(Of Funcionario)(banco, "SELECT DISTINCT A9.CODFIRMA, A9.CPF, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A7.FuncaoComissao, A6.Descricao, A6.GERAAUDESP, A6.PROVIMENTO, A6.CodigoTCE, A6.TIPOCADASTRO, A7.NROCONTA AS NumeroConta, A7.Agencia, A4.COD_BANCO AS Banco, a6.Regime as RegimeJuridico FROM AFPAI16 A16 INNER JOIN AFPAI07 A7 ON A16.codemp = A7.codemp AND A16.codfirma = A7.codfirma AND A16.ano = A7.ano AND A16.mes = A7.mes AND A16.Chapa = A7.Chapa INNER JOIN AFPAI06 A6 ON A6.CODEMP = A16.CODEMP AND A6.CODFIRMA = A16.CODFIRMA AND A6.ANO = A16.ANO AND A6.MES = A16.MES AND A6.CODFUN = A7.CGFUNCAO INNER JOIN AFPAI09 A9 ON A9.CODEMP = A16.CODEMP AND A9.CODFIRMA = A16.CODFIRMA AND A9.CHAPA = A16.CHAPA INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) = @AnoMes )) AND A7.TipMovto <> 6 AND A7.TipMovto <> 10 WHERE A16.codemp = @CodEmp" & Replace(sql, "codFirma", "A16.codFirma") & " AND A16.CODFIRMA = @CodFirma AND A16.ano = @Ano AND A16.mes = @Mes AND A16.movto = @Movto", parametros).ToList
            Return lista
        Catch ex As Exception
            MsgBox("Erro ao consultar os funcionários!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Fetches the AFPAI09 row for the record's firm and chapa into a Funcionario, or Nothing when
    ''' there is none. On an error it returns the Boolean False with no message. The result can
    ''' therefore be a Funcionario, Nothing or False, and callers need to test for both of the last
    ''' two.
    ''' </summary>
    Public Function VerificaFuncionario(funcionario As Funcionario)
        Try
            Dim registro = Dapper.SqlMapper.Query(Of Funcionario)(banco, "Select * from AFPAI09 where codemp = @CodEmp and codfirma = @CodFirma and chapa = @Chapa", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Chapa = funcionario.CODIGO}).FirstOrDefault
            Return registro
        Catch ex As Exception
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Reads the AFPAI06 row whose Codfun equals the record's CGFuncao, for the record's firm and
    ''' the session's year and month, as an untyped row. The four agent list queries inner-join this
    ''' table on the same keys, so an agent they returned had such a row when listed. The pensioner
    ''' queries do not join AFPAI06.
    ''' </summary>
    Public Function VerificaFuncao(funcionario As Funcionario)
        Try
            Dim Funcao = Dapper.SqlMapper.Query(banco, "Select * from AFPAI06 where codemp = @CodEmp and codfirma = @CodFirma and ano = @Ano and mes = @Mes and Codfun = @CodFun", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .CodFun = funcionario.CGFuncao}).FirstOrDefault
            Return Funcao
        Catch ex As Exception
            MsgBox("Erro ao verificar a função!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up a LOTACAOAGP row with tpregistro = 1 for the record's firm and chapa. The function
    ''' code comes from the Funcao argument, not the record's CGFuncao, so the caller chooses which
    ''' function to check. With no ORDER BY, FirstOrDefault takes whichever matching row the server
    ''' returns first, or Nothing.
    ''' </summary>
    Public Function VerificaLotacao(funcionario As Funcionario, Funcao As Integer)
        Try
            Dim lotacaoAgp = Dapper.SqlMapper.Query(banco, "Select * from LOTACAOAGP where codemp = @CodEmp and codfirma = @CodFirma and chapa = @Chapa and Funcao = @Funcao and tpregistro = 1", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Chapa = funcionario.CODIGO, .Funcao = Funcao}).FirstOrDefault
            Return lotacaoAgp
        Catch ex As Exception
            MsgBox("Erro ao verificar a lotação!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the tpregistro = 2 LOTACAOAGP row for the record's firm, chapa and CGFuncao. ORDER
    ''' BY ID DESC with FirstOrDefault picks the row with the highest ID when several match; Nothing
    ''' means there is no such row.
    ''' </summary>
    Public Function Lotacao(funcionario As Funcionario)
        Try
            Dim registro = Dapper.SqlMapper.Query(banco, "Select * from LOTACAOAGP where codemp = @CodEmp and codfirma = @CodFirma and Chapa = @Chapa and funcao = @Funcao and TpRegistro = 2 Order by ID Desc", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Chapa = funcionario.CODIGO, .Funcao = funcionario.CGFuncao}).FirstOrDefault
            Return registro
        Catch ex As Exception
            MsgBox("Erro na lotação!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Runs the same query with the same parameters as Lotacao. For a given record both return the
    ''' same row, or both return Nothing.
    ''' </summary>
    Public Function SituacaoLotacao(funcionario As Funcionario)
        Try
            Dim situacao = Dapper.SqlMapper.Query(banco, "Select * from LOTACAOAGP where codemp = @CodEmp and codfirma = @CodFirma and Chapa = @Chapa and funcao = @Funcao and TpRegistro = 2 Order by ID Desc", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Chapa = funcionario.CODIGO, .Funcao = funcionario.CGFuncao}).FirstOrDefault

            Return situacao
        Catch ex As Exception
            MsgBox("Erro na lotação!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Adds the record's earnings from A12 and A20 for the session period and movement, using two
    ''' separate queries. Only codes below 500 whose A3 entry has GeraAudesp = 1 count.
    ''' ISNULL(SUM(...), 0) turns an empty match into 0 instead of NULL, so SingleOrDefault always
    ''' gets a number. Example: 1500.00 monthly plus 200.00 termination gives 1700.00.
    ''' </summary>
    Public Function CalculoMensalRescisorioVencimento(funcionario As Funcionario)
        Try
            Dim somaTotal As Decimal
            ' One parameter object serves both queries: firm and chapa come from the record,
            ' everything else from CadSis.
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}
            Dim vencimentoMensal = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM (Valvendes),0) FROM AFPAI12 A12 INNER JOIN AFPAI03 A3 ON A3.codemp = A12.codemp AND A3.CodFirma = A12.Codfirma AND A3.Ano = A12.Ano AND A3.Mes = A12.mes AND A3.CodVendes = A12.Codvendes WHERE A12.codemp = @CodEmp AND A12.codfirma = @CodFirma AND A12.ano = @Ano AND A12.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A12.CODVENDES < 500 AND A3.GeraAudesp = 1 ", parametros).SingleOrDefault

            Dim vencimentoRescisorio = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM (Valvendes),0) FROM AFPAI20 A20 INNER JOIN AFPAI03 A3 ON A3.codemp = A20.codemp AND A3.CodFirma = A20.Codfirma AND A3.Ano = A20.Ano AND A3.Mes = A20.mes AND A3.CodVendes = A20.Codvendes WHERE A20.codemp = @CodEmp AND A20.codfirma = @CodFirma AND A20.ano = @Ano AND A20.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A20.CODVENDES < 500 AND A3.GeraAudesp = 1 ", parametros).SingleOrDefault
            somaTotal = vencimentoMensal + vencimentoRescisorio
            Return somaTotal
        Catch ex As Exception
            MsgBox("Erro ao calcular o vencimento!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Earnings from A12 alone, under the same code and GeraAudesp rules. The boundary runs between
    ''' 499 (earning) and 500 (deduction), the same split FolhaSuplementarXML uses to choose each
    ''' verba's Especie.
    ''' </summary>
    Public Function CalculoMensalVencimento(funcionario As Funcionario)
        Try
            Dim vencimentoMensal = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM (Valvendes),0) FROM AFPAI12 A12 INNER JOIN AFPAI03 A3 ON A3.codemp = A12.codemp AND A3.CodFirma = A12.Codfirma AND A3.Ano = A12.Ano AND A3.Mes = A12.mes AND A3.CodVendes = A12.Codvendes WHERE A12.codemp = @CodEmp AND A12.codfirma = @CodFirma AND A12.ano = @Ano AND A12.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A12.CODVENDES < 500 AND A3.GeraAudesp = 1 ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return vencimentoMensal
        Catch ex As Exception
            MsgBox("Erro ao calcular o vencimento!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Termination-table counterpart of CalculoMensalVencimento. It returns 0 when A20 has no
    ''' qualifying rows, and Nothing only after an error message.
    ''' </summary>
    Public Function CalculoRescisorioVencimento(funcionario As Funcionario)
        Try
            Dim vencimentoRescisorio = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM (Valvendes),0) FROM AFPAI20 A20 INNER JOIN AFPAI03 A3 ON A3.codemp = A20.codemp AND A3.CodFirma = A20.Codfirma AND A3.Ano = A20.Ano AND A3.Mes = A20.mes AND A3.CodVendes = A20.Codvendes WHERE A20.codemp = @CodEmp AND A20.codfirma = @CodFirma AND A20.ano = @Ano AND A20.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A20.CODVENDES < 500 AND A3.GeraAudesp = 1 ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return vencimentoRescisorio
        Catch ex As Exception
            MsgBox("Erro ao calcular o vencimento!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Thirteenth-salary earnings from A16. Unlike the A16 list query, the firm here is the
    ''' record's own, not the session's.
    ''' </summary>
    Public Function CalculoDecimoTerceiroVencimento(funcionario As Funcionario)
        Try
            Dim decimoTerceiro = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI16 A16 INNER JOIN AFPAI03 A3 ON A3.codemp = A16.codemp AND A3.CodFirma = A16.Codfirma AND A3.Ano = A16.Ano AND A3.Mes = A16.mes AND A3.CodVendes = A16.Codvendes WHERE A16.codemp = @CodEmp AND A16.codfirma = @CodFirma AND A16.ano = @Ano AND A16.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A16.CODVENDES < 500 AND A3.GeraAudesp = 1 ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return decimoTerceiro
        Catch ex As Exception
            MsgBox("Erro ao calcular o vencimento!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Deduction counterpart of CalculoMensalRescisorioVencimento, using CODVENDES &gt;= 500.
    ''' Together the two methods cover each GeraAudesp code of the record exactly once. With 1700.00
    ''' of earnings and 300.00 of deductions, the difference is 1400.00.
    ''' </summary>
    Public Function CalculoMensalRescisorioDesconto(funcionario As Funcionario)
        Try
            Dim somaTotal As Decimal
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}
            Dim descontoMensal = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM (Valvendes),0) FROM AFPAI12 A12 INNER JOIN AFPAI03 A3 ON A3.codemp = A12.codemp AND A3.CodFirma = A12.Codfirma AND A3.Ano = A12.Ano AND A3.Mes = A12.mes AND A3.CodVendes = A12.Codvendes WHERE A12.codemp = @CodEmp AND A12.codfirma = @CodFirma AND A12.ano = @Ano AND A12.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A12.CODVENDES >= 500 AND A3.GeraAudesp = 1 ", parametros).SingleOrDefault

            Dim descontoRescisorio = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM (Valvendes),0) FROM AFPAI20 A20 INNER JOIN AFPAI03 A3 ON A3.codemp = A20.codemp AND A3.CodFirma = A20.Codfirma AND A3.Ano = A20.Ano AND A3.Mes = A20.mes AND A3.CodVendes = A20.Codvendes WHERE A20.codemp = @CodEmp AND A20.codfirma = @CodFirma AND A20.ano = @Ano AND A20.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A20.CODVENDES >= 500 AND A3.GeraAudesp = 1 ", parametros).SingleOrDefault
            somaTotal = descontoMensal + descontoRescisorio
            Return somaTotal
        Catch ex As Exception
            MsgBox("Erro ao calcular o desconto!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A12 deductions only, 0 when nothing qualifies.
    ''' </summary>
    Public Function CalculoMensalDesconto(funcionario As Funcionario)
        Try
            Dim descontoMensal = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM (Valvendes),0) FROM AFPAI12 A12 INNER JOIN AFPAI03 A3 ON A3.codemp = A12.codemp AND A3.CodFirma = A12.Codfirma AND A3.Ano = A12.Ano AND A3.Mes = A12.mes AND A3.CodVendes = A12.Codvendes WHERE A12.codemp = @CodEmp AND A12.codfirma = @CodFirma AND A12.ano = @Ano AND A12.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A12.CODVENDES >= 500 AND A3.GeraAudesp = 1 ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return descontoMensal
        Catch ex As Exception
            MsgBox("Erro ao calcular o desconto!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A20 deductions only, under the same rules as the monthly one.
    ''' </summary>
    Public Function CalculoRescisorioDesconto(funcionario As Funcionario)
        Try
            Dim descontoRescisorio = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM (Valvendes),0) FROM AFPAI20 A20 INNER JOIN AFPAI03 A3 ON A3.codemp = A20.codemp AND A3.CodFirma = A20.Codfirma AND A3.Ano = A20.Ano AND A3.Mes = A20.mes AND A3.CodVendes = A20.Codvendes WHERE A20.codemp = @CodEmp AND A20.codfirma = @CodFirma AND A20.ano = @Ano AND A20.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A20.CODVENDES >= 500 AND A3.GeraAudesp = 1", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return descontoRescisorio
        Catch ex As Exception
            MsgBox("Erro ao calcular o desconto!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A16 deductions; the firm comes from the record.
    ''' </summary>
    Public Function CalculoDecimoTerceiroDesconto(funcionario As Funcionario)
        Try
            Dim decimoTerceiro = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI16 A16 INNER JOIN AFPAI03 A3 ON A3.codemp = A16.codemp AND A3.CodFirma = A16.Codfirma AND A3.Ano = A16.Ano AND A3.Mes = A16.mes AND A3.CodVendes = A16.Codvendes WHERE A16.codemp = @CodEmp AND A16.codfirma = @CodFirma AND A16.ano = @Ano AND A16.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A16.CODVENDES >= 500 AND A3.GeraAudesp = 1", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return decimoTerceiro
        Catch ex As Exception
            MsgBox("Erro ao calcular o desconto!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lists the record's pay codes from A12 and A20 merged by code, because the FULL JOIN also
    ''' matches codvendes. A code present in both becomes one row whose VALOR is the sum: 100.00
    ''' plus 30.00 gives 130.00. Horas is not summed; A12's hours are taken whenever the A12 side
    ''' exists.
    ''' </summary>
    Public Function VerificaVerbaMensalRescisorio(funcionario As Funcionario) As List(Of VerbasFolha)
        Try
            ' The WHERE on A3.GeraAudesp and the inner join on A3.CODTAB drop codes that have no
            ' A3 entry. Every returned row therefore has existeItem = 1 and a description from
            ' CodigoTabela in the FolhaAuxiliar database.
            Dim verba = Dapper.SqlMapper.Query(Of VerbasFolha)(banco, "SELECT A3.CODTAB, C.DESCRICAO AS DescricaoCODTAB, isnull( A12.codvendes, A20.codvendes ) AS CODIGO, A3.TipoVerba, A3.DesDet AS Descricao, isnull(A12.valvendes, 0) + isnull(A20.valvendes, 0) AS VALOR, CASE WHEN A3.codvendes IS NULL THEN 0 ELSE 1 END AS existeItem, isnull(A12.HVENDES, A20.HVENDES) AS Horas FROM AFPAI12 A12 FULL JOIN AFPAI20 A20 ON A12.codemp = A20.codemp AND A12.Codfirma = A20.Codfirma AND A12.ano = A20.ano AND A12.mes = A20.mes AND A12.Chapa = A20.Chapa AND A12.codvendes = A20.codvendes LEFT JOIN AFPAI03 A3 ON A3.codemp = isnull(A12.codemp, A20.codemp) AND A3.CodFirma = isnull(A12.codfirma, A20.codfirma) AND A3.Ano = isnull(A12.ano, A20.ano) AND A3.Mes = isnull(A12.mes, A20.mes) AND A3.CodVendes = isnull( A12.codvendes, A20.codvendes ) INNER JOIN [FolhaAuxiliar].[dbo].CodigoTabela C ON C.CODIGO = A3.CODTAB WHERE isnull(A12.codemp, A20.codemp) = @CodEmp AND isnull(A12.codfirma, A20.codfirma) = @CodFirma AND isnull(A12.ano, A20.ano) = @Ano AND isnull(A12.mes, A20.mes) = @Mes AND isnull(A12.chapa, A20.chapa) = @Chapa AND isnull(A12.movto, A20.movto) = @Movto AND A3.GeraAudesp = 1 ORDER BY CODIGO ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).ToList
            Return verba
        Catch ex As Exception
            MsgBox("Erro ao verificar a verbas mensal e rescisorio!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Per-code rows from A12, ordered by code, each with its A3 table number (CODTAB), type and
    ''' description. Horas is what FolhaSuplementarXML later passes as the special quantity of the
    ''' verba.
    ''' </summary>
    Public Function VerificaVerbaMensal(funcionario As Funcionario) As List(Of VerbasFolha)
        Try
            Dim verba = Dapper.SqlMapper.Query(Of VerbasFolha)(banco, "SELECT A3.CODTAB, C.DESCRICAO AS DescricaoCODTAB, A12.codvendes AS CODIGO, A3.TipoVerba, A3.DesDet AS Descricao, A12.valvendes AS VALOR, CASE WHEN A3.codvendes IS NULL THEN 0 ELSE 1 END AS existeItem, A12.HVENDES AS Horas FROM AFPAI12 A12 LEFT JOIN AFPAI03 A3 ON A3.codemp = A12.codemp AND A3.CodFirma = A12.Codfirma AND A3.Ano = A12.Ano AND A3.Mes = A12.mes AND A3.CodVendes = A12.Codvendes INNER JOIN [FolhaAuxiliar].[dbo].CodigoTabela C ON C.CODIGO = A3.CODTAB WHERE A12.codemp = @CodEmp AND A12.codfirma = @CodFirma AND A12.ano = @Ano AND A12.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A3.GeraAudesp = 1 ORDER BY A12.CodVEndes ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).ToList
            Return verba
        Catch ex As Exception
            MsgBox("Erro ao verificar a verbas mensal!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A20 version, ordered by code, with values and hours taken straight from A20.
    ''' </summary>
    Public Function VerificaVerbaRescisorio(funcionario As Funcionario) As List(Of VerbasFolha)
        Try
            Dim verba = Dapper.SqlMapper.Query(Of VerbasFolha)(banco, "SELECT A3.CODTAB, C.DESCRICAO AS DescricaoCODTAB, A20.codvendes AS CODIGO, A3.TipoVerba, A3.DesDet AS Descricao, A20.valvendes AS VALOR, CASE WHEN A3.codvendes IS NULL THEN 0 ELSE 1 END AS existeItem, A20.HVENDES AS Horas FROM AFPAI20 A20 LEFT JOIN AFPAI03 A3 ON A3.codemp = A20.codemp AND A3.CodFirma = A20.Codfirma AND A3.Ano = A20.Ano AND A3.Mes = A20.mes AND A3.CodVendes = A20.Codvendes INNER JOIN [FolhaAuxiliar].[dbo].CodigoTabela C ON C.CODIGO = A3.CODTAB WHERE A20.codemp = @CodEmp AND A20.codfirma = @CodFirma AND A20.ano = @Ano AND A20.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A3.GeraAudesp = 1 ORDER BY A20.CodVEndes ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).ToList
            Return verba
        Catch ex As Exception
            MsgBox("Erro ao verificar a verbas rescisorio!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A16 version of the same per-code listing.
    ''' </summary>
    Public Function VerificaDecimoTerceiro(funcionario As Funcionario) As List(Of VerbasFolha)
        Try
            Dim verba = Dapper.SqlMapper.Query(Of VerbasFolha)(banco, "SELECT A3.CODTAB, C.DESCRICAO AS DescricaoCODTAB, A16.codvendes AS CODIGO, A3.TipoVerba, A3.DesDet AS Descricao, A16.valvendes AS VALOR, CASE WHEN A3.codvendes IS NULL THEN 0 ELSE 1 END AS existeItem, A16.HVENDES AS Horas FROM AFPAI16 A16 LEFT JOIN AFPAI03 A3 ON A3.codemp = A16.codemp AND A3.CodFirma = A16.Codfirma AND A3.Ano = A16.Ano AND A3.Mes = A16.mes AND A3.CodVendes = A16.Codvendes INNER JOIN [FolhaAuxiliar].[dbo].CodigoTabela C ON C.CODIGO = A3.CODTAB WHERE A16.codemp = @CodEmp AND A16.codfirma = @CodFirma AND A16.ano = @Ano AND A16.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A3.GeraAudesp = 1 ORDER BY A16.CodVEndes ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).ToList
            Return verba
        Catch ex As Exception
            MsgBox("Erro ao verificar a decimo terceiro!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Checks that a bank code exists in afpai04 for the session's company. Returns an untyped row
    ''' holding only COD_BANCO, or Nothing when the code is unknown or the query fails (after a
    ''' message).
    ''' </summary>
    Public Function VerificaBanco(bancoPagamento As String)
        Try
            Dim registroBanco = Dapper.SqlMapper.Query(banco, "Select COD_BANCO from afpai04 where CodEmpresa = @CodEmp and COD_BANCO = @Banco", New With {.CodEmp = CadSis.CodEmp, .Banco = bancoPagamento}).FirstOrDefault
            Return registroBanco
        Catch ex As Exception
            MsgBox("Erro ao verificar banco!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
#Region "Pensionista"
    ''' <summary>
    ''' Pensioner version of CalculoMensalRescisorio. TipMovto must be 6 or 10, the exact complement
    ''' of the agent queries' filter, and anyone whose PensaoJudicial is S is left out. The IS NULL
    ''' test keeps rows where PensaoJudicial is NULL, which &lt;&gt; 'S' alone would drop. With no
    ''' AFPAI06 join, RegimeJuridico comes from A7 and A9.Qualificacao is selected.
    ''' </summary>
    Public Function CalculoMensalRescisorioPensionista(funcionario As Funcionario, sql As String)
        Try
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Movto = CadSis.Movimento, .AnoMes = CadSis.Ano & CadSis.Mes.ToString.PadLeft(2, "0")}
            ' Here the fragment is rewritten only where codFirma has a space on each side. " AND
            ' codFirma = 1" gets the A7 prefix, while "(codFirma = 1)" or " AND codFirma=1"
            ' reaches the SQL unqualified.
            Dim lista = Dapper.SqlMapper.Query(Of Funcionario)(banco, "SELECT DISTINCT A9.CODFIRMA, A9.CPF, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A7.FuncaoComissao, A7.RegimeJuridico, A9.Qualificacao, A7.NROCONTA AS NumeroConta, A7.Agencia, A4.COD_BANCO AS Banco, A7.BCOPagto FROM AFPAI12 A12 FULL JOIN AFPAI20 A20 ON A12.codemp = A20.codemp AND A12.Codfirma = A20.Codfirma AND A12.ano = A20.ano AND A12.mes = A20.mes AND A12.Chapa = A20.Chapa INNER JOIN AFPAI07 A7 ON isnull(A12.codemp, A20.codemp) = A7.codemp AND isnull(A12.codfirma, A20.codfirma) = A7.codfirma AND isnull(A12.ano, A20.ano) = A7.ano AND isnull(A12.mes, A20.mes) = A7.mes AND isnull(A12.chapa, A20.chapa) = A7.chapa INNER JOIN AFPAI09 A9 ON A7.CODEMP = A9.CODEMP AND A7.CODFIRMA = A9.CODFIRMA AND A7.CHAPA = A9.CHAPA INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) = @AnoMes )) AND (A7.TipMovto = 6 OR A7.TipMovto = 10) WHERE A7.CODEMP = @CodEmp" & Replace(sql, " codFirma ", " A7.codFirma ") & " AND A7.ano = @Ano AND A7.mes = @Mes AND isnull(A12.movto, A20.movto) = @Movto AND ( A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL )", parametros).ToList
            Return lista
        Catch ex As Exception
            MsgBox("Erro ao consultar os pensionistas!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Monthly pensioner list from A12. It is the only pensioner list query that also selects
    ''' A9.Especificar, which FolhaSuplementarXML needs when Qualificacao is 6.
    ''' </summary>
    Public Function CalculoMensalPensionista(funcionario As Funcionario, sql As String)
        Try
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Movto = CadSis.Movimento, .AnoMes = CadSis.Ano & CadSis.Mes.ToString.PadLeft(2, "0")}
            Dim lista = Dapper.SqlMapper.Query(Of Funcionario)(banco, "SELECT DISTINCT A9.CODFIRMA, A9.CPF, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A7.FuncaoComissao, A7.RegimeJuridico, A9.Qualificacao, A9.Especificar, A7.NROCONTA AS NumeroConta, A7.Agencia, A4.COD_BANCO AS Banco, A7.BCOPagto FROM AFPAI12 A12 INNER JOIN AFPAI07 A7 ON A12.codemp = A7.codemp AND A12.codfirma = A7.codfirma AND A12.ano = A7.ano AND A12.mes = A7.mes AND A12.Chapa = A7.Chapa INNER JOIN AFPAI09 A9 ON A7.CODEMP = A9.CODEMP AND A7.CODFIRMA = A9.CODFIRMA AND A7.CHAPA = A9.CHAPA INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) = @AnoMes )) AND (A7.TipMovto = 6 OR A7.TipMovto = 10) WHERE A12.codemp = @CodEmp" & Replace(sql, " codFirma ", " A12.codFirma ") & " AND A12.ano = @Ano AND A12.mes = @Mes AND A12.movto = @Movto AND ( A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL )", parametros).ToList
            Return lista
        Catch ex As Exception
            MsgBox("Erro ao consultar os pensionistas!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A20 pensioner list, under the same TipMovto, PensaoJudicial and spaced-codFirma rules.
    ''' </summary>
    Public Function CalculoRescisorioPensionista(funcionario As Funcionario, sql As String)
        Try
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Movto = CadSis.Movimento, .AnoMes = CadSis.Ano & CadSis.Mes.ToString.PadLeft(2, "0")}
            Dim lista = Dapper.SqlMapper.Query(Of Funcionario)(banco, "SELECT DISTINCT A9.CODFIRMA, A9.CPF, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A7.FuncaoComissao, A7.RegimeJuridico, A9.Qualificacao, A7.NROCONTA AS NumeroConta, A7.Agencia, A4.COD_BANCO AS Banco, A7.BCOPagto FROM AFPAI20 A20 INNER JOIN AFPAI07 A7 ON A20.codemp = A7.codemp AND A20.codfirma = A7.codfirma AND A20.ano = A7.ano AND A20.mes = A7.mes AND A20.Chapa = A7.Chapa INNER JOIN AFPAI09 A9 ON A7.CODEMP = A9.CODEMP AND A7.CODFIRMA = A9.CODFIRMA AND A7.CHAPA = A9.CHAPA INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) = @AnoMes )) AND (A7.TipMovto = 6 OR A7.TipMovto = 10) WHERE A20.codemp = @CodEmp" & Replace(sql, " codFirma ", " A20.codFirma ") & " AND A20.ano = @Ano AND A20.mes = @Mes AND A20.movto = @Movto AND ( A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL )", parametros).ToList
            Return lista
        Catch ex As Exception
            MsgBox("Erro ao consultar os pensionistas!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A16 pensioner list. Unlike CalculoDecimoTerceiro, it does not pin the session's CodFirma, so
    ''' any firm filter comes only from the fragment.
    ''' </summary>
    Public Function CalculoDecimoTerceiroPensionista(funcionario As Funcionario, sql As String)
        Try
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Movto = CadSis.Movimento, .AnoMes = CadSis.Ano & CadSis.Mes.ToString.PadLeft(2, "0")}
            Dim lista = Dapper.SqlMapper.Query(Of Funcionario)(banco, "SELECT DISTINCT A9.CODFIRMA, A9.CPF, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A7.FuncaoComissao, A7.RegimeJuridico, A9.Qualificacao, A7.NROCONTA AS NumeroConta, A7.Agencia, A4.COD_BANCO AS Banco, A7.BCOPagto FROM AFPAI16 A16 INNER JOIN AFPAI07 A7 ON A16.codemp = A7.codemp AND A16.codfirma = A7.codfirma AND A16.ano = A7.ano AND A16.mes = A7.mes AND A16.Chapa = A7.Chapa INNER JOIN AFPAI09 A9 ON A7.CODEMP = A9.CODEMP AND A7.CODFIRMA = A9.CODFIRMA AND A7.CHAPA = A9.CHAPA INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) = @AnoMes )) AND (A7.TipMovto = 6 OR A7.TipMovto = 10) WHERE A16.codemp = @CodEmp" & Replace(sql, " codFirma ", " A16.codFirma ") & " AND A16.ano = @Ano AND A16.mes = @Mes AND A16.movto = @Movto AND ( A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL )", parametros).ToList
            Return lista
        Catch ex As Exception
            MsgBox("Erro ao consultar os pensionistas!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same two-query earnings sum as CalculoMensalRescisorioVencimento; the SQL differs only in
    ''' spacing, so for one record both return the same figure.
    ''' </summary>
    Public Function CalculoMenResVencimentoPensionista(funcionario As Funcionario)
        Try
            Dim somaTotal As Decimal
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}
            Dim vencimentoMensal = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI12 A12 INNER JOIN AFPAI03 A3 ON A3.codemp = A12.codemp AND A3.CodFirma = A12.Codfirma AND A3.Ano = A12.Ano AND A3.Mes = A12.mes AND A3.CodVendes = A12.Codvendes WHERE A12.codemp = @CodEmp AND A12.codfirma = @CodFirma AND A12.ano = @Ano AND A12.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A12.CODVENDES < 500 AND A3.GeraAudesp = 1", parametros).SingleOrDefault

            Dim vencimentoRescisorio = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI20 A20 INNER JOIN AFPAI03 A3 ON A3.codemp = A20.codemp AND A3.CodFirma = A20.Codfirma AND A3.Ano = A20.Ano AND A3.Mes = A20.mes AND A3.CodVendes = A20.Codvendes WHERE A20.codemp = @CodEmp AND A20.codfirma = @CodFirma AND A20.ano = @Ano AND A20.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A20.CODVENDES < 500 AND A3.GeraAudesp = 1", parametros).SingleOrDefault
            somaTotal = vencimentoMensal + vencimentoRescisorio
            Return somaTotal
        Catch ex As Exception
            MsgBox("Erro ao calcular o vencimento!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same query as CalculoMensalVencimento, so agents and pensioners get their A12 earnings under
    ''' identical code rules.
    ''' </summary>
    Public Function CalculoMensalVencimentoPensionista(funcionario As Funcionario)
        Try
            ' Like the other pensioner sums, this filters by the record's own CodFirma, which is
            ' not the session's when all firms are read together.
            Dim vencimentoMensal = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI12 A12 INNER JOIN AFPAI03 A3 ON A3.codemp = A12.codemp AND A3.CodFirma = A12.Codfirma AND A3.Ano = A12.Ano AND A3.Mes = A12.mes AND A3.CodVendes = A12.Codvendes WHERE A12.codemp = @CodEmp AND A12.codfirma = @CodFirma AND A12.ano = @Ano AND A12.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A12.CODVENDES < 500 AND A3.GeraAudesp = 1", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return vencimentoMensal
        Catch ex As Exception
            MsgBox("Erro ao calcular o vencimento!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A20 pensioner earnings, 0 when nothing qualifies.
    ''' </summary>
    Public Function CalculoRescisorioVencimentoPensionista(funcionario As Funcionario)
        Try
            Dim vencimentoRescisorio = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI20 A20 INNER JOIN AFPAI03 A3 ON A3.codemp = A20.codemp AND A3.CodFirma = A20.Codfirma AND A3.Ano = A20.Ano AND A3.Mes = A20.mes AND A3.CodVendes = A20.Codvendes WHERE A20.codemp = @CodEmp AND A20.codfirma = @CodFirma AND A20.ano = @Ano AND A20.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A20.CODVENDES < 500 AND A3.GeraAudesp = 1", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return vencimentoRescisorio
        Catch ex As Exception
            MsgBox("Erro ao calcular o vencimento!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A16 pensioner earnings, below code 500 with GeraAudesp = 1.
    ''' </summary>
    Public Function CalculoDecimoTerceiroVencimentoPensionista(funcionario As Funcionario)
        Try
            Dim decimoTerceiro = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI16 A16 INNER JOIN AFPAI03 A3 ON A3.codemp = A16.codemp AND A3.CodFirma = A16.Codfirma AND A3.Ano = A16.Ano AND A3.Mes = A16.mes AND A3.CodVendes = A16.Codvendes WHERE A16.codemp = @CodEmp AND A16.codfirma = @CodFirma AND A16.ano = @Ano AND A16.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A16.CODVENDES < 500 AND A3.GeraAudesp = 1 ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return decimoTerceiro
        Catch ex As Exception
            MsgBox("Erro ao calcular o vencimento!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Deduction sum over A12 plus A20 for a pensioner, the counterpart of
    ''' CalculoMenResVencimentoPensionista. Example: 80.00 plus 20.00 gives 100.00.
    ''' </summary>
    Public Function CalculoMenResDescontoPensionista(funcionario As Funcionario)
        Try
            Dim somaTotal As Decimal
            ' Both the monthly and the termination deduction queries here use the record's own
            ' funcionario.CodFirma.
            Dim parametros = New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}
            Dim descontoMensal = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI12 A12 INNER JOIN AFPAI03 A3 ON A3.codemp = A12.codemp AND A3.CodFirma = A12.Codfirma AND A3.Ano = A12.Ano AND A3.Mes = A12.mes AND A3.CodVendes = A12.Codvendes WHERE A12.codemp = @CodEmp AND A12.codfirma = @CodFirma AND A12.ano = @Ano AND A12.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A12.CODVENDES >= 500 AND A3.GeraAudesp = 1", parametros).SingleOrDefault

            Dim descontoRescisorio = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI20 A20 INNER JOIN AFPAI03 A3 ON A3.codemp = A20.codemp AND A3.CodFirma = A20.Codfirma AND A3.Ano = A20.Ano AND A3.Mes = A20.mes AND A3.CodVendes = A20.Codvendes WHERE A20.codemp = @CodEmp AND A20.codfirma = @CodFirma AND A20.ano = @Ano AND A20.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A20.CODVENDES >= 500 AND A3.GeraAudesp = 1 ", parametros).SingleOrDefault
            somaTotal = descontoMensal + descontoRescisorio
            Return somaTotal
        Catch ex As Exception
            MsgBox("Erro ao calcular o desconto!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A12 pensioner deductions, codes 500 and up.
    ''' </summary>
    Public Function CalculoMensalDescontoPensionista(funcionario As Funcionario)
        Try
            Dim descontoMensal = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI12 A12 INNER JOIN AFPAI03 A3 ON A3.codemp = A12.codemp AND A3.CodFirma = A12.Codfirma AND A3.Ano = A12.Ano AND A3.Mes = A12.mes AND A3.CodVendes = A12.Codvendes WHERE A12.codemp = @CodEmp AND A12.codfirma = @CodFirma AND A12.ano = @Ano AND A12.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A12.CODVENDES >= 500 AND A3.GeraAudesp = 1", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return descontoMensal
        Catch ex As Exception
            MsgBox("Erro ao calcular o desconto!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A20 pensioner deductions.
    ''' </summary>
    Public Function CalculoRescisorioDescontoPensionista(funcionario As Funcionario)
        Try
            Dim descontoRescisorio = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI20 A20 INNER JOIN AFPAI03 A3 ON A3.codemp = A20.codemp AND A3.CodFirma = A20.Codfirma AND A3.Ano = A20.Ano AND A3.Mes = A20.mes AND A3.CodVendes = A20.Codvendes WHERE A20.codemp = @CodEmp AND A20.codfirma = @CodFirma AND A20.ano = @Ano AND A20.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A20.CODVENDES >= 500 AND A3.GeraAudesp = 1 ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return descontoRescisorio
        Catch ex As Exception
            MsgBox("Erro ao calcular o desconto!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A16 pensioner deductions.
    ''' </summary>
    Public Function CalculoDecimoTerceiroDescontoPensionista(funcionario As Funcionario)
        Try
            Dim decimoTerceiro = Dapper.SqlMapper.Query(Of Decimal)(banco, "SELECT isnull(SUM(Valvendes), 0) FROM AFPAI16 A16 INNER JOIN AFPAI03 A3 ON A3.codemp = A16.codemp AND A3.CodFirma = A16.Codfirma AND A3.Ano = A16.Ano AND A3.Mes = A16.mes AND A3.CodVendes = A16.Codvendes WHERE A16.codemp = @CodEmp AND A16.codfirma = @CodFirma AND A16.ano = @Ano AND A16.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A16.CODVENDES >= 500 AND A3.GeraAudesp = 1 ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).SingleOrDefault
            Return decimoTerceiro
        Catch ex As Exception
            MsgBox("Erro ao calcular o desconto!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same merged query as VerificaVerbaMensalRescisorio, mapped to VerbaPensionista. It has no
    ''' ORDER BY, so rows come in the server's order, while the other verba queries sort by code.
    ''' </summary>
    Public Function VerificaPensionistaMensalRescisorio(funcionario As Funcionario) As List(Of VerbaPensionista)
        Try
            Dim verba = Dapper.SqlMapper.Query(Of VerbaPensionista)(banco, "SELECT A3.CODTAB, C.DESCRICAO AS DescricaoCODTAB, isnull( A12.codvendes, A20.codvendes ) AS CODIGO, A3.TipoVerba, A3.DesDet AS Descricao, isnull(A12.valvendes, 0) + isnull(A20.valvendes, 0) AS VALOR, CASE WHEN A3.codvendes IS NULL THEN 0 ELSE 1 END AS existeItem, isnull(A12.HVENDES, A20.HVENDES) AS Horas FROM AFPAI12 A12 FULL JOIN AFPAI20 A20 ON A12.codemp = A20.codemp AND A12.Codfirma = A20.Codfirma AND A12.ano = A20.ano AND A12.mes = A20.mes AND A12.Chapa = A20.Chapa AND A12.codvendes = A20.codvendes LEFT JOIN AFPAI03 A3 ON A3.codemp = isnull(A12.codemp, A20.codemp) AND A3.CodFirma = isnull(A12.codfirma, A20.codfirma) AND A3.Ano = isnull(A12.ano, A20.ano) AND A3.Mes = isnull(A12.mes, A20.mes) AND A3.CodVendes = isnull( A12.codvendes, A20.codvendes ) INNER JOIN [FolhaAuxiliar].[dbo].CodigoTabela C ON C.CODIGO = A3.CODTAB WHERE isnull(A12.codemp, A20.codemp) = @CodEmp AND isnull(A12.codfirma, A20.codfirma) = @CodFirma AND isnull(A12.ano, A20.ano) = @Ano AND isnull(A12.mes, A20.mes) = @Mes AND isnull(A12.chapa, A20.chapa) = @Chapa AND isnull(A12.movto, A20.movto) = @Movto AND A3.GeraAudesp = 1 ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).ToList
            Return verba
        Catch ex As Exception
            MsgBox("Erro ao verificar o calculo mensal e rescisorio do pensionista!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A12 per-code rows for a pensioner, ordered by code.
    ''' </summary>
    Public Function VerificaPensionistaMensal(funcionario As Funcionario) As List(Of VerbaPensionista)
        Try
            Dim verba = Dapper.SqlMapper.Query(Of VerbaPensionista)(banco, "SELECT A3.CODTAB, C.DESCRICAO AS DescricaoCODTAB, A12.codvendes AS CODIGO, A3.TipoVerba, A3.DesDet AS Descricao, A12.valvendes AS VALOR, CASE WHEN A3.codvendes IS NULL THEN 0 ELSE 1 END AS existeItem, A12.HVENDES AS Horas FROM AFPAI12 A12 LEFT JOIN AFPAI03 A3 ON A3.codemp = A12.codemp AND A3.CodFirma = A12.Codfirma AND A3.Ano = A12.Ano AND A3.Mes = A12.mes AND A3.CodVendes = A12.Codvendes INNER JOIN [FolhaAuxiliar].[dbo].CodigoTabela C ON C.CODIGO = A3.CODTAB WHERE A12.codemp = @CodEmp AND A12.codfirma = @CodFirma AND A12.ano = @Ano AND A12.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A3.GeraAudesp = 1 ORDER BY A12.CodVEndes ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).ToList
            Return verba
        Catch ex As Exception
            MsgBox("Erro ao verificar o calculo mensal do pensionista!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A20 per-code rows for a pensioner, ordered by code.
    ''' </summary>
    Public Function VerificaPensionistaRescisorio(funcionario As Funcionario) As List(Of VerbaPensionista)
        Try
            Dim verba = Dapper.SqlMapper.Query(Of VerbaPensionista)(banco, "SELECT A3.CODTAB, C.DESCRICAO AS DescricaoCODTAB, A20.codvendes AS CODIGO, A3.TipoVerba, A3.DesDet AS Descricao, A20.valvendes AS VALOR, CASE WHEN A3.codvendes IS NULL THEN 0 ELSE 1 END AS existeItem, A20.HVENDES AS Horas FROM AFPAI20 A20 LEFT JOIN AFPAI03 A3 ON A3.codemp = A20.codemp AND A3.CodFirma = A20.Codfirma AND A3.Ano = A20.Ano AND A3.Mes = A20.mes AND A3.CodVendes = A20.Codvendes INNER JOIN [FolhaAuxiliar].[dbo].CodigoTabela C ON C.CODIGO = A3.CODTAB WHERE A20.codemp = @CodEmp AND A20.codfirma = @CodFirma AND A20.ano = @Ano AND A20.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A3.GeraAudesp = 1 ORDER BY A20.CodVEndes ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).ToList
            Return verba
        Catch ex As Exception
            MsgBox("Erro ao verificar a rescisão do pensionista !", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A16 per-code rows for a pensioner, ordered by code.
    ''' </summary>
    Public Function VerificaPensionistaDecimoTerceiro(funcionario As Funcionario) As List(Of VerbaPensionista)
        Try
            Dim verba = Dapper.SqlMapper.Query(Of VerbaPensionista)(banco, "SELECT A3.CODTAB, C.DESCRICAO AS DescricaoCODTAB, A16.codvendes AS CODIGO, A3.TipoVerba, A3.DesDet AS Descricao, A16.valvendes AS VALOR, CASE WHEN A3.codvendes IS NULL THEN 0 ELSE 1 END AS existeItem, A16.HVENDES AS Horas FROM AFPAI16 A16 LEFT JOIN AFPAI03 A3 ON A3.codemp = A16.codemp AND A3.CodFirma = A16.Codfirma AND A3.Ano = A16.Ano AND A3.Mes = A16.mes AND A3.CodVendes = A16.Codvendes INNER JOIN [FolhaAuxiliar].[dbo].CodigoTabela C ON C.CODIGO = A3.CODTAB WHERE A16.codemp = @CodEmp AND A16.codfirma = @CodFirma AND A16.ano = @Ano AND A16.mes = @Mes AND chapa = @Chapa AND movto = @Movto AND A3.GeraAudesp = 1 ORDER BY A16.CodVEndes ", New With {.CodEmp = CadSis.CodEmp, .CodFirma = funcionario.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Chapa = funcionario.CODIGO, .Movto = CadSis.Movimento}).ToList
            Return verba
        Catch ex As Exception
            MsgBox("Erro ao verificar o decimo terceiro do pensionista!", MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Gera o XML da Folha Suplementar.
    ''' </summary>
    ''' <param name="FolhaGridSuplementar">
    ''' Lista que será percorrida para geração do XML.
    ''' </param>
    ''' <param name="dataPagamento">
    ''' Data de pagamento da Folha Suplementar.
    ''' </param>
    Public Shared Sub FolhaSuplementarXML(FolhaGridSuplementar As List(Of FolhaSuplementar), dataPagamento As String)
        ' A validation failure shows a message and leaves through Exit Sub. Exceptions from
        ' conversions or from AdicionarQuantidadeEspecialVerbaSuplementar are wrapped at the verba
        ' level and at the person level, then shown by the outer Catch. The file is written only
        ' after both loops finish, so a run that stops early writes nothing.
        Try
            'Verifica se a lista principal foi informada.
            If FolhaGridSuplementar Is Nothing Then
                MsgBox("A lista da Folha Suplementar não foi informada.", vbExclamation)
                Exit Sub
            End If

            'Verifica se existem registros para gerar o XML.
            If FolhaGridSuplementar.Count = 0 Then
                MsgBox("Não existem registros da Folha Suplementar para gerar o XML.", vbInformation)
                Exit Sub
            End If

            Dim dataPagamentoXml As DateTime

            ' TryParse uses the current culture, so the accepted format follows the machine's
            ' settings (day first under pt-BR, for instance). The parsed value is then written as
            ' yyyy-MM-dd.
            If String.IsNullOrWhiteSpace(dataPagamento) OrElse Not DateTime.TryParse(dataPagamento, dataPagamentoXml) Then
                MsgBox("A data de pagamento informada é inválida." & vbCrLf &
                   "Data informada: " & Convert.ToString(dataPagamento), vbExclamation)
                Exit Sub
            End If

            'Separa funcionários e pensionistas.
            ' Pensionista = "N" → funcionário.
            ' Pensionista = "S" → pensionista.
            Dim listaFuncionarios As List(Of FolhaSuplementar) = FolhaGridSuplementar.Where(Function(x) x Is Nothing = False AndAlso String.Equals(Convert.ToString(x.Pensionista).Trim, "N", StringComparison.OrdinalIgnoreCase)).ToList
            Dim listaPensionistas As List(Of FolhaSuplementar) = FolhaGridSuplementar.Where(Function(x) x Is Nothing = False AndAlso String.Equals(Convert.ToString(x.Pensionista).Trim, "S", StringComparison.OrdinalIgnoreCase)).ToList

            'Verifica se existem registros após fazer a separação.
            If listaFuncionarios.Count = 0 AndAlso listaPensionistas.Count = 0 Then
                MsgBox("Não existem agentes públicos ou pensionistas válidos para gerar o XML da Folha Suplementar.", vbInformation)
                Exit Sub
            End If

            ' The XML is assembled as text, not through an XML writer, so every free-text value
            ' must go through EscaparXML. Numbers, formatted dates and the digit-only CPF are
            ' appended directly because they cannot contain markup characters.
            Dim sb As New System.Text.StringBuilder()

            'Nome do arquivo. Padrão das outras classes.
            Dim nomeArquivo As String = "FolhaSuplementarXML-" & MonthName(CadSis.Mes, False) & CadSis.Ano & "-" & Today.ToString("ddMMyyyy") & ".xml"

            'Caminho de destino. Padrão das outras classes.
            Dim caminhoArquivo As String = CadSis.CaminhoB & "\Audesp\" & CadSis.NomeEntidade & "\FolhaSuplementar\" & CadSis.Ano & "\"
            CadSis.VerificaCaminho(caminhoArquivo)
            ' The file name joins MonthName of the session month in the current culture, the year
            ' and today as ddMMyyyy. A second run on the same day for the same period gets the
            ' same name, and the writer below replaces the earlier file.
            Dim filePath As String = System.IO.Path.Combine(caminhoArquivo, nomeArquivo)
            With MdiPrincipal
                .lblTexto.Text = "Gerando XML da Folha Suplementar..."
                .BarraCarregamento.EditValue = 0
                ' The maximum is the number of people to be written, and each finished person adds
                ' one. An early Exit Sub leaves the bar part way and the label still saying
                ' generation is in progress.
                .BarraCarregamento.Properties.Maximum = listaFuncionarios.Count + listaPensionistas.Count

                ' The declared ISO-8859-1 must match the StreamWriter's encoding below. Characters
                ' outside that set are replaced by question marks through the encoding's default
                ' fallback.
                sb.AppendLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")

                sb.AppendLine("<rem:FolhaSuplementarAgentePublico")
                ' The schema location names the file for the session year, the same year-specific
                ' file the validation step looks for.
                sb.AppendLine("xsi:schemaLocation=""http://www.tce.sp.gov.br/audesp/xml/remuneracao ../folhasuplementar/AUDESP_FOLHA_SUPLEMENTAR_AGENTE_PUBLICO_" & CadSis.Ano & "_A.XSD""")
                sb.AppendLine("xmlns:qpc=""http://www.tce.sp.gov.br/audesp/xml/quadropessoal-cargos""")
                sb.AppendLine("xmlns:qp=""http://www.tce.sp.gov.br/audesp/xml/quadropessoal""")
                sb.AppendLine("xmlns:gen=""http://www.tce.sp.gov.br/audesp/xml/generico""")
                sb.AppendLine("xmlns:qpf=""http://www.tce.sp.gov.br/audesp/xml/quadropessoal-funcoes""")
                sb.AppendLine("xmlns:ap=""http://www.tce.sp.gov.br/audesp/xml/atospessoal""")
                sb.AppendLine("xmlns:an=""http://www.tce.sp.gov.br/audesp/xml/atosnormativos""")
                sb.AppendLine("xmlns:rem=""http://www.tce.sp.gov.br/audesp/xml/remuneracao""")
                sb.AppendLine("xmlns:lap=""http://www.tce.sp.gov.br/audesp/xml/quadrofuncional-lotacaoagentepublico""")
                sb.AppendLine("xmlns:ag=""http://www.tce.sp.gov.br/audesp/xml/quadrofuncional-agentepublico""")
                sb.AppendLine("xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"">")

                sb.AppendLine("    <rem:Descritor>")
                ' Descritor carries the session year, entity and municipality padded to four
                ' digits (35 becomes 0035), today as the creation date, and the month padded to
                ' two digits (3 becomes 03). DataPagamento follows once for the whole file, before
                ' any person block.
                sb.AppendLine("        <gen:AnoExercicio>" & CadSis.Ano & "</gen:AnoExercicio>")
                sb.AppendLine("        <gen:TipoDocumento>Folha Suplementar</gen:TipoDocumento>")
                sb.AppendLine("        <gen:Entidade>" & EscaparXML(Convert.ToString(CadSis.CodEntidade)) & "</gen:Entidade>")
                sb.AppendLine("        <gen:Municipio>" & Convert.ToString(CadSis.CodMunicipio).PadLeft(4, "0"c) & "</gen:Municipio>")
                sb.AppendLine("        <gen:DataCriacaoXML>" & Now.ToString("yyyy-MM-dd") & "</gen:DataCriacaoXML>")
                sb.AppendLine("        <gen:MesExercicio>" & CadSis.Mes.ToString.PadLeft(2, "0") & "</gen:MesExercicio>")
                sb.AppendLine("    </rem:Descritor>")

                '-------------------------------------------------------------
                sb.AppendLine("        <rem:DataPagamento>" & dataPagamentoXml.ToString("yyyy-MM-dd") & "</rem:DataPagamento>")
                '-------------------------------------------------------------
                For Each funcionario As FolhaSuplementar In listaFuncionarios
                    ' Agents are all written before any pensioner, whatever the grid order was.
                    Try
                        '-------------------------------------------------------------
                        ' Validações antes de montar o bloco do funcionário.
                        Dim matricula As String = Convert.ToString(funcionario.Codigo).Trim
                        ' The checks run in a fixed order: matricula, name, CPF presence and
                        ' length, then the remaining fields. The first one that fails stops the
                        ' whole run, so the user sees one problem at a time.
                        Dim nome As String = Convert.ToString(funcionario.Nome).Trim
                        ' SomenteNumeros strips punctuation, so "111.222.333-44" becomes 11
                        ' digits; the length test below then requires exactly 11.
                        Dim cpf As String = SomenteNumeros(Convert.ToString(funcionario.CPF))

                        If String.IsNullOrWhiteSpace(matricula) Then
                            MsgBox("Existe um agente público sem matrícula informada." & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If

                        If String.IsNullOrWhiteSpace(nome) Then
                            MsgBox("O nome do agente público não foi informado." & vbCrLf &
                               "Matrícula: " & matricula, vbExclamation)
                            Exit Sub
                        End If

                        If String.IsNullOrWhiteSpace(cpf) Then
                            MsgBox("O CPF do agente público não foi informado." & vbCrLf &
                               "Matrícula: " & matricula & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If

                        If cpf.Length <> 11 Then
                            MsgBox("O CPF do agente público é inválido." & vbCrLf &
                               "Matrícula: " & matricula & vbCrLf &
                               "Nome: " & nome & vbCrLf &
                               "CPF: " & cpf, vbExclamation)
                            Exit Sub
                        End If

                        ' CargoPolitico is not required; when blank, an empty CargoPolitico
                        ' element is still written.
                        Dim cargoPolitico As String = Convert.ToString(funcionario.CargoPolitico).Trim

                        Dim funcaoGoverno As String = Convert.ToString(funcionario.FuncaoGoverno).Trim

                        If String.IsNullOrWhiteSpace(funcaoGoverno) Then
                            MsgBox("A função de governo do agente público não foi informada." & vbCrLf &
                               "Matrícula: " & matricula & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If

                        ' PadLeft only adds zeros up to two characters: "4" becomes "04" and "12"
                        ' stays "12".
                        funcaoGoverno = funcaoGoverno.PadLeft(2, "0"c)

                        Dim codigoCargo As String = Convert.ToString(funcionario.Funcao).Trim

                        If String.IsNullOrWhiteSpace(codigoCargo) Then
                            MsgBox("O código do cargo do agente público não foi informado." & vbCrLf &
                               "Matrícula: " & matricula & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If

                        ' With GeraFirma = 1, cargo "120" of firm 3 is written as "120-3".
                        ' Otherwise the code from Funcao is written as it is.
                        If CadSis.GeraFirma = 1 Then
                            codigoCargo &= "-" & Convert.ToString(funcionario.CodFirma)
                        End If

                        Dim situacao As String = Convert.ToString(funcionario.Situacao).Trim
                        Dim regimeJuridico As String = Convert.ToString(funcionario.RegimeJuridico).Trim
                        Dim acimaTeto As String = Convert.ToString(funcionario.AcimaTeto).Trim

                        If String.IsNullOrWhiteSpace(situacao) Then
                            MsgBox("A situação do agente público não foi informada." & vbCrLf &
                               "Matrícula: " & matricula & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If

                        If String.IsNullOrWhiteSpace(regimeJuridico) Then
                            MsgBox("O regime jurídico do agente público não foi informado." & vbCrLf &
                               "Matrícula: " & matricula & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If

                        If String.IsNullOrWhiteSpace(acimaTeto) Then
                            MsgBox("A informação de autorização para recebimento acima do teto não foi informada." & vbCrLf &
                               "Matrícula: " & matricula & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If

                        Dim formaPagamento As Integer
                        ' TipoPagto must parse as a positive integer. Any such value is written,
                        ' but only 1 also requires and writes bank, agency and account.
                        If Integer.TryParse(Convert.ToString(funcionario.TipoPagto), formaPagamento) = False OrElse formaPagamento <= 0 Then
                            MsgBox("A forma de pagamento do agente público é inválida." & vbCrLf &
                               "Matrícula: " & matricula & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If

                        ' If a field holds Nothing, Convert.ToDecimal gives 0; text it cannot read
                        ' as a number throws. The person-level Catch then wraps that with the code
                        ' and name.
                        Dim totalBruta As Decimal = Convert.ToDecimal(funcionario.Vencimento)
                        Dim totalDescontos As Decimal = Convert.ToDecimal(funcionario.Desconto)
                        Dim totalLiquido As Decimal = Convert.ToDecimal(funcionario.Liquido)
                        Dim valorPagoContaCorrente As Decimal = Convert.ToDecimal(funcionario.ValorPagto)
                        Dim valorPagoOutrasFormas As Decimal = Convert.ToDecimal(funcionario.ValorPagtoOutra)

                        ' A gross or deduction total below zero stops the run; the net and the two
                        ' paid amounts are written as they are.
                        If totalBruta < 0 Then
                            MsgBox("O total da remuneração bruta não pode ser negativo." & vbCrLf &
                               "Matrícula: " & matricula & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If

                        If totalDescontos < 0 Then
                            MsgBox("O total de descontos não pode ser negativo." & vbCrLf &
                               "Matrícula: " & matricula & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If

                        ' Each person needs at least one verba. A list holding only Nothing
                        ' entries passes this check and produces a Valores block with no Verbas.
                        If funcionario.VerbaList Is Nothing OrElse funcionario.VerbaList.Count = 0 Then
                            MsgBox("O agente público não possui verbas na Folha Suplementar." & vbCrLf &
                               "Matrícula: " & matricula & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If
                        '-------------------------------------------------------------
                        ' Montagem do bloco do funcionário.
                        sb.AppendLine("    <rem:IdentificacaoAgentePublico>")
                        ' The lotação municipality and entity come from the session, not from the
                        ' record's CodigoMunicipioFuncao or CodigoEntidadeFuncao. If this element
                        ' order changes, the schema check at the end is what reports it.
                        sb.AppendLine("        <ap:CPF Tipo=""02"">")
                        sb.AppendLine("            <gen:Numero>" & cpf & "</gen:Numero>")
                        sb.AppendLine("        </ap:CPF>")
                        sb.AppendLine("        <ap:Nome>" & EscaparXML(nome) & "</ap:Nome>")
                        sb.AppendLine("            <ap:MunicipioLotacao>" & Convert.ToString(CadSis.CodMunicipio).PadLeft(4, "0"c) & "</ap:MunicipioLotacao>")
                        sb.AppendLine("            <ap:EntidadeLotacao>" & EscaparXML(Convert.ToString(CadSis.CodEntidade)) & "</ap:EntidadeLotacao>")
                        sb.AppendLine("        <ap:CargoPolitico>" & EscaparXML(cargoPolitico) & "</ap:CargoPolitico>")
                        sb.AppendLine("        <ap:FuncaoGoverno>" & EscaparXML(funcaoGoverno) & "</ap:FuncaoGoverno>")
                        sb.AppendLine("        <ap:CodigoCargo>" & EscaparXML(codigoCargo) & "</ap:CodigoCargo>")
                        sb.AppendLine("        <ap:Matricula>" & EscaparXML(matricula) & "</ap:Matricula>")
                        sb.AppendLine("        <ap:Situacao>" & EscaparXML(situacao) & "</ap:Situacao>")
                        sb.AppendLine("        <ap:RegimeJuridico>" & EscaparXML(regimeJuridico) & "</ap:RegimeJuridico>")
                        sb.AppendLine("        <ap:PossuiAutorizRecebAcimaTeto>" & EscaparXML(acimaTeto) & "</ap:PossuiAutorizRecebAcimaTeto>")

                        ' The process number is optional: its element is written only when the
                        ' field has text after trimming.
                        Dim processoJudicial As String = Convert.ToString(funcionario.ProcessoJudicial).Trim

                        If String.IsNullOrWhiteSpace(processoJudicial) = False Then
                            sb.AppendLine("        <ap:NumeroProcessoJudicial>" & EscaparXML(processoJudicial) & "</ap:NumeroProcessoJudicial>")
                        End If

                        '-------------------------------------------------------------
                        ' 5. Forma de pagamento
                        sb.AppendLine("        <rem:formaPagamento>" & formaPagamento & "</rem:formaPagamento>")

                        ' Bank data is checked only when the payment form is 1; for any other
                        ' value the three bank fields are neither validated nor written.
                        If formaPagamento = 1 Then

                            Dim banco As String = Convert.ToString(funcionario.Banco).Trim
                            Dim agencia As String = Convert.ToString(funcionario.Agencia).Trim
                            Dim contaCorrente As String = Convert.ToString(funcionario.ContaCorrente).Trim

                            If String.IsNullOrWhiteSpace(banco) Then
                                MsgBox("O banco do agente público não foi informado." & vbCrLf &
                                   "Matrícula: " & matricula & vbCrLf &
                                   "Nome: " & nome, vbExclamation)
                                Exit Sub
                            End If

                            If String.IsNullOrWhiteSpace(agencia) Then
                                MsgBox("A agência do agente público não foi informada." & vbCrLf &
                                   "Matrícula: " & matricula & vbCrLf &
                                   "Nome: " & nome, vbExclamation)
                                Exit Sub
                            End If

                            If String.IsNullOrWhiteSpace(contaCorrente) Then
                                MsgBox("A conta corrente do agente público não foi informada." & vbCrLf &
                                   "Matrícula: " & matricula & vbCrLf &
                                   "Nome: " & nome, vbExclamation)
                                Exit Sub
                            End If

                            sb.AppendLine("        <rem:numeroBanco>" & EscaparXML(banco) & "</rem:numeroBanco>")
                            sb.AppendLine("        <rem:agencia>" & EscaparXML(agencia) & "</rem:agencia>")
                            sb.AppendLine("        <rem:ContaCorrente>" & EscaparXML(contaCorrente) & "</rem:ContaCorrente>")

                        End If
                        '-------------------------------------------------------------
                        ' 7. Resumo financeiro
                        sb.AppendLine("        <rem:Valores>")
                        ' FormatarDecimalXML writes two decimals with a dot whatever the machine's
                        ' culture, so 1234.5 becomes 1234.50.
                        sb.AppendLine("            <rem:totalGeralDaRemuneracaoBruta>" & FormatarDecimalXML(totalBruta) & "</rem:totalGeralDaRemuneracaoBruta>")
                        sb.AppendLine("            <rem:totalGeralDeDescontos>" & FormatarDecimalXML(totalDescontos) & "</rem:totalGeralDeDescontos>")
                        sb.AppendLine("            <rem:totalGeralDaRemuneracaoLiquida>" & FormatarDecimalXML(totalLiquido) & "</rem:totalGeralDaRemuneracaoLiquida>")

                        sb.AppendLine("            <rem:valorPagoContaCorrente>" & FormatarDecimalXML(valorPagoContaCorrente) & "</rem:valorPagoContaCorrente>")
                        sb.AppendLine("            <rem:valorPagoOutrasFormas>" & FormatarDecimalXML(valorPagoOutrasFormas) & "</rem:valorPagoOutrasFormas>")

                        ' Each verba is validated and written in list order inside Valores, after
                        ' the five totals.
                        For Each verba In funcionario.VerbaList

                            Try
                                ' A Nothing entry is skipped silently: it neither stops the run
                                ' nor appears in the file.
                                If verba Is Nothing Then
                                    Continue For
                                End If

                                Dim codigoVerba As String = Convert.ToString(verba.Codigo).Trim

                                If String.IsNullOrWhiteSpace(codigoVerba) Then
                                    MsgBox("Existe uma verba sem código informado." & vbCrLf &
                                       "Matrícula: " & matricula & vbCrLf &
                                       "Nome: " & nome, vbExclamation)
                                    Exit Sub
                                End If
                                ' codigoVerba stays unchanged for the messages, while
                                ' codigoVerbaXml goes into the file. With GeraFirmaVerba = 1, code
                                ' 101 of firm 2 is written as 101-2.
                                Dim codigoVerbaXml As String = codigoVerba

                                'Se for para gerar com firma.
                                'No caso: A quantidade que está setada = 1.
                                If CadSis.GeraFirmaVerba = 1 Then
                                    codigoVerbaXml = codigoVerbaXml & "-" & Convert.ToString(funcionario.CodFirma)
                                End If

                                ' A negative value stops the run, while zero is accepted and
                                ' written as 0.00.
                                Dim valorVerba As Decimal = Convert.ToDecimal(verba.Valor)

                                If valorVerba < 0 Then
                                    MsgBox("O valor da verba não pode ser negativo." & vbCrLf &
                                       "Matrícula: " & matricula & vbCrLf &
                                       "Nome: " & nome & vbCrLf &
                                       "Verba: " & codigoVerba & " - " & Convert.ToString(verba.Descricao), vbExclamation)
                                    Exit Sub
                                End If

                                Dim tipoVerba As String = Convert.ToString(verba.TipoVerba).Trim

                                If String.IsNullOrWhiteSpace(tipoVerba) Then
                                    MsgBox("O tipo da verba não foi informado." & vbCrLf &
                                       "Matrícula: " & matricula & vbCrLf &
                                       "Nome: " & nome & vbCrLf &
                                       "Verba: " & codigoVerba, vbExclamation)
                                    Exit Sub
                                End If

                                Dim especie As Integer

                                ' Especie uses the same 500 boundary as the sum queries: code 499
                                ' gives 2 and code 500 gives 1. The code is converted again from
                                ' verba.Codigo, so a code containing letters passes the blank
                                ' check and then throws here. The Catch below wraps that with the
                                ' verba's code and description.
                                If Convert.ToDecimal(verba.Codigo) < 500 Then
                                    especie = 2
                                Else
                                    especie = 1
                                End If
                                sb.AppendLine("            <rem:Verbas>")
                                sb.AppendLine("                <rem:MunicipioVerbaRemuneratoria>" & Convert.ToString(CadSis.CodMunicipio).PadLeft(4, "0"c) & "</rem:MunicipioVerbaRemuneratoria>")
                                sb.AppendLine("                <rem:EntidadeVerbaRemuneratoria>" & EscaparXML(Convert.ToString(CadSis.CodEntidade)) & "</rem:EntidadeVerbaRemuneratoria>")
                                sb.AppendLine("                <rem:CodigoVerbaRemuneratoria>" & EscaparXML(codigoVerbaXml) & "</rem:CodigoVerbaRemuneratoria>")
                                sb.AppendLine("                <rem:Valor>" & FormatarDecimalXML(valorVerba) & "</rem:Valor>")
                                ' Natureza is the constant 2 for every verba, agent or pensioner.
                                sb.AppendLine("                <rem:Natureza>2</rem:Natureza>")
                                sb.AppendLine("                <rem:Especie>" & especie & "</rem:Especie>")
                                sb.AppendLine("                <rem:TipoVerbaRemuneratoria>")
                                sb.AppendLine("                    <rem:CodigoTipoVerbaRemuneratoria>" & EscaparXML(tipoVerba) & "</rem:CodigoTipoVerbaRemuneratoria>")
                                ' After the type element, the helper call may add one quantity
                                ' element, chosen by CODTAB, from the Horas field. It throws
                                ' instead of showing a message, so a bad quantity reaches the user
                                ' through both wrapping Catch blocks. If CODTAB holds Nothing,
                                ' Convert turns it into table 0, which gets no special element.
                                sb.AppendLine("                </rem:TipoVerbaRemuneratoria>")
                                'Validações especiais para tabelas 42, feristas, licença prêmio e férias.
                                AdicionarQuantidadeEspecialVerbaSuplementar(sb, Convert.ToInt32(verba.CODTAB), Convert.ToDecimal(verba.Horas), matricula, nome, codigoVerba, Convert.ToString(verba.Descricao))
                                sb.AppendLine("            </rem:Verbas>")
                            Catch ex As Exception
                                ' Rethrown with the person and verba, so the final message points
                                ' at the exact item; the original exception is kept as
                                ' InnerException.
                                Throw New Exception("Erro ao processar uma verba da Folha Suplementar." & vbCrLf &
                                                "Funcionário: " & Convert.ToString(funcionario.Codigo) & " - " & Convert.ToString(funcionario.Nome) & vbCrLf &
                                                "Verba: " & Convert.ToString(verba.Codigo) & " - " & Convert.ToString(verba.Descricao) & vbCrLf &
                                                "Detalhe: " & ex.Message, ex)
                            End Try

                        Next verba
                        sb.AppendLine("        </rem:Valores>")

                        sb.AppendLine("    </rem:IdentificacaoAgentePublico>")

                        ' The bar advances only after a person's block is complete. DoEvents lets
                        ' the form repaint the bar and label during the loop, and also lets it
                        ' process other input while the run continues.
                        .BarraCarregamento.EditValue = CInt(.BarraCarregamento.EditValue) + 1
                        Application.DoEvents()
                    Catch ex As Exception
                        ' The second wrap adds the person's code and name around the verba
                        ' message, so a verba error ends up with two Detalhe parts.
                        Throw New Exception("Erro ao processar a Folha Suplementar." & vbCrLf &
                                    "Código: " & Convert.ToString(funcionario.Codigo) & vbCrLf &
                                    "Nome: " & Convert.ToString(funcionario.Nome) & vbCrLf &
                                    "Detalhe: " & ex.Message, ex)
                    End Try
                Next funcionario

                For Each pensionista In listaPensionistas
                    Try
                        '-------------------------------------------------------------
                        ' Validações antes de montar o bloco do pensionista.
                        Dim matricula As String = Convert.ToString(pensionista.Codigo).Trim
                        ' Pensioners are checked with their own rule set. The matricula is read
                        ' but not required; it only reaches the quantity helper's error messages.
                        Dim nome As String = Convert.ToString(pensionista.Nome).Trim
                        Dim cpf As String = SomenteNumeros(Convert.ToString(pensionista.CPF))

                        If String.IsNullOrWhiteSpace(nome) Then
                            MsgBox("O nome do pensionista não foi informado." & vbCrLf &
                               "Matrícula: " & matricula, vbExclamation)
                            Exit Sub
                        End If

                        If String.IsNullOrWhiteSpace(cpf) Then
                            MsgBox("O CPF do pensionista não foi informado." & vbCrLf &
                               "Nome: " & nome, vbExclamation)
                            Exit Sub
                        End If

                        If cpf.Length <> 11 Then
                            MsgBox("O CPF do pensionista é inválido." & vbCrLf &
                               "Nome: " & nome & vbCrLf &
                               "CPF: " & cpf, vbExclamation)
                            Exit Sub
                        End If

                        Dim dataNascimento As DateTime
                        ' The birth date is parsed with the current culture and written as
                        ' yyyy-MM-dd. Nothing or blank fails the parse and stops the run.
                        If DateTime.TryParse(Convert.ToString(pensionista.DataNascimento), dataNascimento) = False Then
                            MsgBox("A data de nascimento do pensionista é inválida." & vbCrLf &
                               "Nome: " & nome & vbCrLf &
                               "CPF: " & cpf, vbExclamation)
                            Exit Sub
                        End If

                        Dim qualificacao As String = Convert.ToString(pensionista.Qualificacao).Trim
                        If String.IsNullOrWhiteSpace(qualificacao) Then
                            MsgBox("A qualificação do pensionista não foi informada." & vbCrLf &
                               "Nome: " & nome & vbCrLf &
                               "CPF: " & cpf, vbExclamation)
                            Exit Sub
                        End If

                        ' Especificar is read untrimmed and without Convert. It is required, and
                        ' written, only when the trimmed Qualificacao is exactly "6".
                        Dim outraQualificacao As String = pensionista.Especificar
                        If qualificacao = "6" AndAlso String.IsNullOrWhiteSpace(outraQualificacao) Then
                            MsgBox("A outra qualificação do pensionista não foi informada." & vbCrLf &
                               "Nome: " & nome & vbCrLf &
                               "CPF: " & cpf, vbExclamation)
                            Exit Sub
                        End If

                        Dim formaPagamento As Integer
                        ' Same payment-form rule as for agents: a positive integer is required,
                        ' and bank details are required only for 1.
                        If Integer.TryParse(Convert.ToString(pensionista.TipoPagto), formaPagamento) = False OrElse formaPagamento <= 0 Then
                            MsgBox("A forma de pagamento do pensionista é inválida." & vbCrLf &
                               "Nome: " & nome & vbCrLf &
                               "CPF: " & cpf, vbExclamation)
                            Exit Sub
                        End If

                        Dim totalBruta As Decimal = Convert.ToDecimal(pensionista.Vencimento)
                        Dim totalDescontos As Decimal = Convert.ToDecimal(pensionista.Desconto)
                        Dim totalLiquido As Decimal = Convert.ToDecimal(pensionista.Liquido)

                        Dim valorPagoContaCorrente As Decimal = Convert.ToDecimal(pensionista.ValorPagto)
                        Dim valorPagoOutrasFormas As Decimal = Convert.ToDecimal(pensionista.ValorPagtoOutra)

                        If totalBruta < 0 Then
                            MsgBox("O total da remuneração bruta do pensionista não pode ser negativo." & vbCrLf &
                               "Nome: " & nome & vbCrLf &
                               "CPF: " & cpf, vbExclamation)
                            Exit Sub
                        End If

                        If totalDescontos < 0 Then
                            MsgBox("O total de descontos do pensionista não pode ser negativo." & vbCrLf &
                               "Nome: " & nome & vbCrLf &
                               "CPF: " & cpf, vbExclamation)
                            Exit Sub
                        End If

                        ' As for agents, at least one verba is required, and Nothing entries
                        ' inside the list are skipped later.
                        If pensionista.VerbaPensionistaList Is Nothing OrElse pensionista.VerbaPensionistaList.Count = 0 Then
                            MsgBox("O pensionista não possui verbas na Folha Suplementar." & vbCrLf &
                               "Nome: " & nome & vbCrLf &
                               "CPF: " & cpf, vbExclamation)
                            Exit Sub
                        End If
                        '-------------------------------------------------------------
                        ' Montagem do bloco do pensionista.
                        sb.AppendLine("    <rem:IdentificacaoPensionista>")
                        ' The pensioner block orders its fields differently from the agent block.
                        ' Name and birth date come before CPF, and the session's municipality and
                        ' entity follow the qualification.
                        sb.AppendLine("        <ap:Nome>" & EscaparXML(nome) & "</ap:Nome>")
                        sb.AppendLine("        <ap:DataNascimento>" & dataNascimento.ToString("yyyy-MM-dd") & "</ap:DataNascimento>")
                        sb.AppendLine("        <ap:CPF Tipo=""02"">")
                        sb.AppendLine("            <gen:Numero>" & cpf & "</gen:Numero>")
                        sb.AppendLine("        </ap:CPF>")
                        sb.AppendLine("        <ap:QualificacaoPensionista>" & EscaparXML(qualificacao) & "</ap:QualificacaoPensionista>")
                        ' The extra qualification element exists only for qualification 6,
                        ' matching the check above.
                        If qualificacao = "6" Then
                            sb.AppendLine("        <ap:OutraQualificacaoPensionista>" & EscaparXML(outraQualificacao) & "</ap:OutraQualificacaoPensionista>")
                        End If
                        sb.AppendLine("        <ap:MunicipioLotacaoAgentePublico>" & Convert.ToString(CadSis.CodMunicipio).PadLeft(4, "0"c) & "</ap:MunicipioLotacaoAgentePublico>")
                        sb.AppendLine("        <ap:EntidadeLotacaoAgentePublico>" & EscaparXML(Convert.ToString(CadSis.CodEntidade)) & "</ap:EntidadeLotacaoAgentePublico>")
                        sb.AppendLine("        <rem:formaPagamento>" & formaPagamento & "</rem:formaPagamento>")

                        If formaPagamento = 1 Then

                            Dim banco As String = Convert.ToString(pensionista.Banco).Trim
                            Dim agencia As String = Convert.ToString(pensionista.Agencia).Trim
                            Dim contaCorrente As String = Convert.ToString(pensionista.ContaCorrente).Trim

                            If String.IsNullOrWhiteSpace(banco) Then
                                MsgBox("O banco do pensionista não foi informado." & vbCrLf &
                                   "Nome: " & nome & vbCrLf &
                                   "CPF: " & cpf, vbExclamation)
                                Exit Sub
                            End If

                            If String.IsNullOrWhiteSpace(agencia) Then
                                MsgBox("A agência do pensionista não foi informada." & vbCrLf &
                                   "Nome: " & nome & vbCrLf &
                                   "CPF: " & cpf, vbExclamation)
                                Exit Sub
                            End If

                            If String.IsNullOrWhiteSpace(contaCorrente) Then
                                MsgBox("A conta corrente do pensionista não foi informada." & vbCrLf &
                                   "Nome: " & nome & vbCrLf &
                                   "CPF: " & cpf, vbExclamation)
                                Exit Sub
                            End If

                            sb.AppendLine("        <rem:numeroBanco>" & EscaparXML(banco) & "</rem:numeroBanco>")
                            sb.AppendLine("        <rem:agencia>" & EscaparXML(agencia) & "</rem:agencia>")
                            sb.AppendLine("        <rem:ContaCorrente>" & EscaparXML(contaCorrente) & "</rem:ContaCorrente>")

                        End If
                        '-------------------------------------------------------------
                        ' Resumo financeiro.
                        sb.AppendLine("        <rem:Valores>")
                        sb.AppendLine("            <rem:totalGeralDaRemuneracaoBruta>" & FormatarDecimalXML(totalBruta) & "</rem:totalGeralDaRemuneracaoBruta>")
                        sb.AppendLine("            <rem:totalGeralDeDescontos>" & FormatarDecimalXML(totalDescontos) & "</rem:totalGeralDeDescontos>")
                        sb.AppendLine("            <rem:totalGeralDaRemuneracaoLiquida>" & FormatarDecimalXML(totalLiquido) & "</rem:totalGeralDaRemuneracaoLiquida>")

                        sb.AppendLine("            <rem:valorPagoContaCorrente>" & FormatarDecimalXML(valorPagoContaCorrente) & "</rem:valorPagoContaCorrente>")
                        sb.AppendLine("            <rem:valorPagoOutrasFormas>" & FormatarDecimalXML(valorPagoOutrasFormas) & "</rem:valorPagoOutrasFormas>")

                        ' Pensioner verbas go through the same checks, suffix rule and Especie
                        ' split as agent verbas.
                        For Each verba In pensionista.VerbaPensionistaList
                            Try
                                If verba Is Nothing Then
                                    Continue For
                                End If

                                Dim codigoVerba As String = Convert.ToString(verba.Codigo).Trim

                                If String.IsNullOrWhiteSpace(codigoVerba) Then
                                    MsgBox("Existe uma verba de pensionista sem código informado." & vbCrLf &
                                       "Nome: " & nome & vbCrLf &
                                       "CPF: " & cpf, vbExclamation)
                                    Exit Sub
                                End If

                                Dim codigoVerbaXml As String = codigoVerba

                                ' The firm suffix depends on GeraFirmaVerba and uses the
                                ' pensioner's own CodFirma.
                                If CadSis.GeraFirmaVerba = 1 Then
                                    codigoVerbaXml &= "-" & Convert.ToString(pensionista.CodFirma)
                                End If

                                Dim valorVerba As Decimal = Convert.ToDecimal(verba.Valor)

                                If valorVerba < 0 Then
                                    MsgBox("O valor da verba do pensionista não pode ser negativo." & vbCrLf &
                                       "Nome: " & nome & vbCrLf &
                                       "CPF: " & cpf & vbCrLf &
                                       "Verba: " & codigoVerba & " - " & Convert.ToString(verba.Descricao), vbExclamation)
                                    Exit Sub
                                End If

                                Dim tipoVerba As String = Convert.ToString(verba.TipoVerba).Trim

                                If String.IsNullOrWhiteSpace(tipoVerba) Then
                                    MsgBox("O tipo da verba do pensionista não foi informado." & vbCrLf &
                                       "Nome: " & nome & vbCrLf &
                                       "CPF: " & cpf & vbCrLf &
                                       "Verba: " & codigoVerba, vbExclamation)
                                    Exit Sub
                                End If

                                Dim especie As Integer

                                ' Same 500 split: codes below 500 get Especie 2, the rest 1.
                                If Convert.ToDecimal(verba.Codigo) < 500 Then
                                    especie = 2
                                Else
                                    especie = 1
                                End If

                                sb.AppendLine("            <rem:Verbas>")
                                sb.AppendLine("                <rem:MunicipioVerbaRemuneratoria>" & Convert.ToString(CadSis.CodMunicipio).PadLeft(4, "0"c) & "</rem:MunicipioVerbaRemuneratoria>")
                                sb.AppendLine("                <rem:EntidadeVerbaRemuneratoria>" & EscaparXML(Convert.ToString(CadSis.CodEntidade)) & "</rem:EntidadeVerbaRemuneratoria>")
                                sb.AppendLine("                <rem:CodigoVerbaRemuneratoria>" & EscaparXML(codigoVerbaXml) & "</rem:CodigoVerbaRemuneratoria>")
                                sb.AppendLine("                <rem:Valor>" & FormatarDecimalXML(valorVerba) & "</rem:Valor>")
                                sb.AppendLine("                <rem:Natureza>2</rem:Natureza>")
                                sb.AppendLine("                <rem:Especie>" & especie & "</rem:Especie>")
                                sb.AppendLine("                <rem:TipoVerbaRemuneratoria>")
                                sb.AppendLine("                    <rem:CodigoTipoVerbaRemuneratoria>" & EscaparXML(tipoVerba) & "</rem:CodigoTipoVerbaRemuneratoria>")
                                ' The matricula passed to the helper below was never checked for
                                ' pensioners, so its error text may show it blank.
                                sb.AppendLine("                </rem:TipoVerbaRemuneratoria>")
                                'Validações especiais para tabelas 42, feristas, licença prêmio e férias.
                                AdicionarQuantidadeEspecialVerbaSuplementar(sb, Convert.ToInt32(verba.CODTAB), Convert.ToDecimal(verba.Horas), matricula, nome, codigoVerba, Convert.ToString(verba.Descricao))
                                sb.AppendLine("            </rem:Verbas>")
                            Catch ex As Exception
                                ' Wrapped as in the agent loop, with "Pensionista" in the text so
                                ' the message shows which loop failed.
                                Throw New Exception("Erro ao processar uma verba da Folha Suplementar Pensionista." & vbCrLf &
                                            "Funcionário: " & Convert.ToString(pensionista.Codigo) & " - " & Convert.ToString(pensionista.Nome) & vbCrLf &
                                            "Verba: " & Convert.ToString(verba.Codigo) & " - " & Convert.ToString(verba.Descricao) & vbCrLf &
                                            "Detalhe: " & ex.Message, ex)
                            End Try

                        Next verba
                        sb.AppendLine("        </rem:Valores>")

                        sb.AppendLine("    </rem:IdentificacaoPensionista>")

                        .BarraCarregamento.EditValue = CInt(.BarraCarregamento.EditValue) + 1
                        Application.DoEvents()
                    Catch ex As Exception
                        Throw New Exception("Erro ao processar a Folha Suplementar Pensionista." & vbCrLf &
                                    "Código: " & Convert.ToString(pensionista.Codigo) & vbCrLf &
                                    "Nome: " & Convert.ToString(pensionista.Nome) & vbCrLf &
                                    "Detalhe: " & ex.Message, ex)
                    End Try

                Next pensionista
                ' The root element is closed only after both loops; a run that stops early never
                ' reaches the write below.
                sb.AppendLine("</rem:FolhaSuplementarAgentePublico>")

                '-------------------------------------------------------------
                ' Gravação do arquivo.
                '-------------------------------------------------------------
                Using sw As New StreamWriter(filePath, False, System.Text.Encoding.GetEncoding("ISO-8859-1"))
                    ' The writer opens with append False, so an existing file of the same name is
                    ' replaced. The text is encoded as ISO-8859-1 to match the declaration.
                    sw.Write(sb.ToString())
                End Using
                ' The schema is looked up under the current Windows user's profile, with the
                ' session year in its file name. If it is absent, the XML is kept but not
                ' validated.
                If File.Exists("C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\folhasuplementar\AUDESP_FOLHA_SUPLEMENTAR_AGENTE_PUBLICO_" & CadSis.Ano & "_A.XSD") Then
                    ' ValidaXML is given the written file path, so it checks what is on disk
                    ' rather than the in-memory text.
                    Dim erroValidacao As String = CadSis.ValidaXML(filePath, "C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\folhasuplementar\AUDESP_FOLHA_SUPLEMENTAR_AGENTE_PUBLICO_" & CadSis.Ano & "_A.XSD")
                    ' An empty string back from ValidaXML is treated as success. Any
                    ' other text is shown to the user as the validation messages, and the file
                    ' stays on disk either way.
                    If erroValidacao <> "" Then
                        MsgBox(erroValidacao, MsgBoxStyle.Exclamation)
                        .lblTexto.Text = "Arquivo XML gerado com erros!"
                    Else
                        MsgBox("Arquivo XML gerado com sucesso!", MsgBoxStyle.Information)
                        .lblTexto.Text = "Arquivo XML gerado com sucesso!"
                    End If
                Else
                    MsgBox("Não foi possível validar o arquivo XML. O arquivo foi gerado, mas pode possuir erros em sua estrutura!" & vbCrLf &
                           "Favor verificar o caminho dos arquivos XSD do Coletor AUDESP.", vbExclamation)
                    .lblTexto.Text = "Arquivo XML gerado, mas não validado!"
                End If
                ' The output folder opens in Explorer in all three outcomes: valid, invalid or not
                ' validated. The quotes keep a path with spaces as a single argument.
                Shell("explorer.exe " & """" & caminhoArquivo & """", AppWinStyle.MaximizedFocus)
            End With

        Catch ex As Exception
            ' Anything not caught earlier ends here, including the wrapped loop errors and errors
            ' from writing. ex.Message already holds the nested Detalhe texts, so the user sees
            ' which item failed.
            MsgBox("Erro ao gerar o XML da Folha Suplementar." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Formata valores decimais para XML usando ponto como separador decimal.
    ''' </summary>
    Private Shared Function FormatarDecimalXML(valor As Decimal) As String
        ' InvariantCulture fixes the dot, and the format adds no thousands grouping: 1234.5
        ' becomes 1234.50 and 0 becomes 0.00. Under a comma-decimal culture the plain ToString
        ' would give 1234,50. Extra decimals are rounded to two.
        Return valor.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Faz o escape de caracteres especiais para XML.
    ''' </summary>
    Private Shared Function EscaparXML(valor As String) As String
        ' Example: A & B's <x> becomes A &amp; B&apos;s &lt;x&gt;. Quotes and apostrophes are
        ' escaped as well, though element text would not need it.
        If String.IsNullOrEmpty(valor) Then Return String.Empty

        ' The ampersand must be replaced first. If it ran later, the "&" inside "&lt;", "&gt;" and
        ' the other entities would be escaped again, so "<" would come out as "&amp;lt;". Null or
        ' empty input returns an empty string, which leaves an empty element rather than dropping
        ' it.
        Return valor.
            Replace("&", "&amp;").
            Replace("<", "&lt;").
            Replace(">", "&gt;").
            Replace("""", "&quot;").
            Replace("'", "&apos;")
    End Function

    ''' <summary>
    ''' Remove qualquer caractere não numérico de um valor informado.
    ''' </summary>
    Private Shared Function SomenteNumeros(valor As String) As String
        ' Blank input gives an empty string, which the callers report as a missing CPF.
        ' Char.IsDigit accepts any Unicode decimal digit, not only 0 to 9.
        If String.IsNullOrWhiteSpace(valor) Then Return String.Empty

        Return New String(valor.Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function

    ''' <summary>
    ''' Inclui a quantidade especial da verba quando a tabela exigir.
    ''' Tabela 42: quantidade de horas extras.
    ''' Tabelas 31, 32, 36, 76 e 88: quantidade de dias de férias.
    ''' Tabelas 38 e 59: quantidade de dias de licença-prêmio.
    ''' </summary>
    Private Shared Sub AdicionarQuantidadeEspecialVerbaSuplementar(
    sb As System.Text.StringBuilder,
    codTab As Integer,
    horas As Decimal,
    matricula As String,
    nome As String,
    codigoVerba As String,
    descricaoVerba As String)

        ' Appends at most one quantity element, chosen by CODTAB, inside the current Verbas block;
        ' any other table number adds nothing. Each branch refuses a quantity of zero or less by
        ' throwing, and the caller's Catch blocks turn that into the final message. The value
        ' checked is the verba's Horas field, even for day counts.
        If codTab = 42 Then

            If horas <= 0 Then
                Throw New Exception("A quantidade de horas extras é inválida." & vbCrLf &
                            "Matrícula: " & matricula & vbCrLf &
                            "Nome: " & nome & vbCrLf &
                            "Verba: " & codigoVerba & " - " & descricaoVerba)
            End If

            ' Overtime hours keep two decimals: 7.5 becomes 7.50.
            sb.AppendLine("        <rem:QuantidadeHorasExtras>" & FormatarDecimalXML(horas) & "</rem:QuantidadeHorasExtras>")
            Exit Sub
        End If

        If codTab = 31 OrElse codTab = 32 OrElse codTab = 36 OrElse codTab = 76 OrElse codTab = 88 Then

            If horas <= 0 Then
                Throw New Exception("A quantidade de dias de férias é inválida." & vbCrLf &
                            "Matrícula: " & matricula & vbCrLf &
                            "Nome: " & nome & vbCrLf &
                            "Verba: " & codigoVerba & " - " & descricaoVerba)
            End If

            ' Vacation days are also written with two decimals, so 30 becomes 30.00.
            sb.AppendLine("        <rem:QuantidadeDiasFerias>" & FormatarDecimalXML(horas) & "</rem:QuantidadeDiasFerias>")
            Exit Sub
        End If

        If codTab = 38 OrElse codTab = 59 Then

            If horas <= 0 Then
                Throw New Exception("A quantidade de dias de licença-prêmio é inválida." & vbCrLf &
                            "Matrícula: " & matricula & vbCrLf &
                            "Nome: " & nome & vbCrLf &
                            "Verba: " & codigoVerba & " - " & descricaoVerba)
            End If

            ' Licença-prêmio days are truncated to a whole number, so 30.9 becomes 30. A value
            ' such as 0.5 passes the first check, truncates to 0 and is refused by the second.
            Dim quantidadeDias As Integer = CInt(Math.Truncate(horas))

            If quantidadeDias <= 0 Then
                Throw New Exception("A quantidade de dias de licença-prêmio é inválida." & vbCrLf &
                            "Matrícula: " & matricula & vbCrLf &
                            "Nome: " & nome & vbCrLf &
                            "Verba: " & codigoVerba & " - " & descricaoVerba)
            End If

            ' Unlike the other two quantities, this one is written as a whole number with no
            ' decimal part.
            sb.AppendLine("        <rem:QuantidadeDiasLicencaPremio>" & quantidadeDias & "</rem:QuantidadeDiasLicencaPremio>")
        End If

    End Sub

End Class
