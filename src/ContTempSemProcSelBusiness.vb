' Loads Temporary Hires Without Selection Process records from two sources into one list, shows
' them in a grid and writes the pending ones to an XML file. LerCSV turns each row of the chosen
' semicolon CSV into a record marked Enviado or Inconsistente. LerBase appends one Pendente record
' per matching database hire to that same list, and ArrumaGrid binds the list to the grid sorted
' by status. ContratacaoTemporariosSemProcessoSeletivoXML validates only the Pendente records and
' writes them to an ISO-8859-1 file, then checks it against an XSD when one is found. All methods
' share state through CadSis (company, firm, year, month, entity, paths, counters) and through
' MdiPrincipal's dialog, progress bar, labels and grid.
Imports Dapper
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml
Imports DevExpress.XtraGrid
Imports GeraXML.EnumHelper

''' <summary>
''' Queries and inserts go through banco, inherited from Connection, using Dapper's Query and
''' Execute. Grid and progress updates act directly on MdiPrincipal's controls, so every method here
''' is meant to run on the UI thread.
''' </summary>
Public Class ContTempSemProcSelBusiness
    Inherits Connection

    ''' <summary>
    ''' Parses the file last picked in MdiPrincipal.OpenFileDialog1 and returns one record per data
    ''' row. Only columns 0, 1 and 5 are read. An empty column 5 makes the row Inconsistente and
    ''' adds one to CadSis.Total. Any other value makes the row Enviado. When the file can't be
    ''' opened or read at all, a message is shown and Nothing is returned, so callers must handle a
    ''' Nothing list.
    ''' </summary>
    Public Function LerCSV() As List(Of ContTempSemProcSel)
        Try
            Dim processoSeletivoList As New List(Of ContTempSemProcSel)
            ' The dialog must already hold a file name. An empty name makes FileInfo throw, which
            ' lands in the outer Catch and returns Nothing.
            Dim csvFile As New FileInfo(MdiPrincipal.OpenFileDialog1.FileName)
            Dim leitor As New FileIO.TextFieldParser(csvFile.FullName, System.Text.Encoding.Default)
            leitor.TextFieldType = FileIO.FieldType.Delimited
            leitor.Delimiters = New String() {";"}
            ' Quoted fields may contain ";" without being split, so a quoted municipality or
            ' entity name stays in one column.
            leitor.HasFieldsEnclosedInQuotes = True
            Dim campos() As String
            Dim processoSeletivo As ContTempSemProcSel
            Dim enviado As Integer
            While leitor.EndOfData = False
                Try
                    ' A malformed line, or a row with fewer than six fields (campos(5) out of
                    ' range), throws inside this inner Try. That row is silently skipped, and
                    ' reading goes on with the next line.
                    campos = leitor.ReadFields
                    ' Skips the title row, the column-header row whose first cell is "Município",
                    ' and rows with an empty first cell. Every other row counts as data.
                    If campos(0) <> "Cadastro de Contratação de Temporários sem Processo Seletivo" And campos(0) <> "Município" And campos(0) <> "" Then
                        processoSeletivo = New ContTempSemProcSel
                        processoSeletivo.Municipio = campos(0)
                        processoSeletivo.EntidadeDescricao = campos(1)

                        ' Column 5 is the only status signal. For example, a row ending in ";"
                        ' with nothing after it gives enviado = 0, while any text there gives 1.
                        If campos(5) = "" Then
                            enviado = 0
                        Else
                            enviado = 1
                        End If

                        Application.DoEvents()

                        'Recupera o status do ato
                        If enviado = 0 Then '"Erro"
                            processoSeletivo.Status = Status.Inconsistente
                            processoSeletivo.StatusDescricao = Status.Inconsistente.ToString
                            processoSeletivo.Image = My.Resources.cancel_blue
                            ' Both branches leave CadSis.Total one higher than before. This method
                            ' never resets it, so the count covers every inconsistent row seen
                            ' since Total was last set.
                            If CadSis.Total = 0 Then
                                CadSis.Total = 1
                            Else
                                CadSis.Total = CadSis.Total + 1
                            End If
                        ElseIf enviado = 1 Then '"Sucesso"
                            processoSeletivo.Status = Status.Enviado
                            processoSeletivo.StatusDescricao = Status.Enviado.ToString
                            processoSeletivo.Image = My.Resources.ok
                        End If
                        processoSeletivoList.Add(processoSeletivo)

                        processoSeletivo = New ContTempSemProcSel
                    End If
                Catch ex As Exception

                End Try
                ' The progress bar advances once per line read, including skipped, header and
                ' failed lines. Its Maximum has to be set before this method runs.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            End While
            ' The parser is closed and the loading indicator hidden only on the normal path. The
            ' list is returned even when it is empty.
            leitor.Close()
            Application.DoEvents()
            MdiPrincipal.pbLoading.Visible = False

            Return processoSeletivoList
        Catch ex As Exception
            MsgBox("Erro ao Ler CSV de Contratação de Temporários sem Processo Seletivo. Favor informar a MILELOR Sistemas!", MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the hire query for CadSis's company, firm, year and month and appends one Pendente
    ''' record per row to processoSeletivoList. The same list is returned, usually the one LerCSV
    ''' produced. The sql argument is pasted after the fixed WHERE clause, so it must start with
    ''' AND/OR or be empty. On any failure a message is shown and Nothing is returned, while records
    ''' already appended stay in the caller's list.
    ''' </summary>
    Public Function LerBase(processoSeletivoList As List(Of ContTempSemProcSel), sql As String) As List(Of ContTempSemProcSel)
        Try
            ' String.Format fills {0}-{3} from CadSis and {4} with sql. Because the WHERE tests
            ' columns of A6 and T, rows without a matching AFPAI06 or TrabalhadorAdmissao row drop
            ' out even though those are LEFT JOINs. Only active employees (ATIVID = 0) without a
            ' judicial pension are kept, with PROVIMENTO 5, ExercicioAtividade 3 and the
            ' temporary-without-selection flag set. When several HistoricoVagas rows match one
            ' function, DISTINCT can still return one row per distinct FundamentoLegal.
            Dim Result = banco.Query(Of ContTempSemProcSel)(
                         String.Format("SELECT DISTINCT
	                        A9.CHAPA AS Codigo,
	                        A9.NOME AS nomeContratado,
	                        A9.DTNASC AS DataNascimento,
                            A9.PIS,
	                        A9.CPF AS cpfContratado,
	                        A6.CodigoTCE,
	                        A7.CGFUNCAO AS codigoFuncao,
	                        A7.DTAADMISSAO AS dataInicio,
	                        A6.ExercicioAtividade,
	                        T.DataPrazoDeterminado AS DataTermino,
	                        T.IdConcurso,
	                        T.houveEntregaDeclaracaoBens,
	                        T.admissaoTemporariaSemProcessoSeletivo,
	                        DATEDIFF(
		                        DAY,
		                        A7.DTAADMISSAO,
		                        T.DataPrazoDeterminado
	                        ) AS PrazoMaximoContratacao,
	                        (
		                        SELECT
			                        TOP 1 CPF
		                        FROM
			                        ResponsavelInformacoesEletronica
		                        ORDER BY
			                        Codigo DESC
	                        ) AS cpfResponsavelContratacao,
	                        (
		                        SELECT
			                        CASE AN.Tipo
		                        WHEN 1 THEN
			                        'Constituição Estadual'
		                        WHEN 2 THEN
			                        'Constituição Federal'
		                        WHEN 3 THEN
			                        'Decreto'
		                        WHEN 4 THEN
			                        'Emenda Constitucional'
		                        WHEN 5 THEN
			                        'Instruções'
		                        WHEN 6 THEN
			                        'Lei'
		                        WHEN 7 THEN
			                        'Lei Complementar'
		                        WHEN 8 THEN
			                        'Portaria'
		                        WHEN 9 THEN
			                        'Regime Interno'
		                        WHEN 10 THEN
			                        'Decreto Lei'
		                        WHEN 11 THEN
			                        'Atos da Mesa'
		                        WHEN 12 THEN
			                        'Lei Orgânica'
		                        WHEN 13 THEN
			                        'Estatuto'
		                        WHEN 14 THEN
			                        'Emenda Constitucional'
		                        WHEN 15 THEN
			                        'Resolução'
		                        WHEN 16 THEN
			                        'Medida Provisória'
		                        WHEN 17 THEN
			                        'Acordo Coletivo de Trabalho (empresas)'
		                        WHEN 18 THEN
			                        'Convenção'
		                        WHEN 19 THEN
			                        'Ordem de Serviço'
		                        WHEN 20 THEN
			                        'Convênio'
		                        WHEN 21 THEN
			                        'Parecer'
		                        WHEN 22 THEN
			                        'Ata de Assembleia'
		                        ELSE
			                        ''
		                        END
		                        FROM AtosNormativo AN WHERE AN.Tipo = HV.TipoAto AND AN.CODEMP = HV.CodEmp AND AN.CODFIRMA = HV.CodFirma AND AN.Numero = HV.NumeroAto AND AN.Ano = HV.AnoAto
	                        ) + ' ' + CONVERT (VARCHAR(10), HV.NumeroAto)+ '/' + CONVERT (VARCHAR(10), HV.AnoAto) AS FundamentoLegal
                        FROM AFPAI09 A9  
                        INNER JOIN AFPAI07 A7   
	                        ON A9.CODEMP = A7.CODEMP AND A9.CODFIRMA = A7.CODFIRMA AND A9.CHAPA = A7.chapa  
                        LEFT JOIN TrabalhadorAdmissao T   
	                        ON T.CODEMP = A7.CODEMP AND T.CODFIRMA = A7.CODFIRMA AND T.CHAPA = A7.CHAPA  
                        LEFT JOIN Concurso C   
	                        ON C.ID = T.IdConcurso  
                        LEFT JOIN AFPAI06 A6   
	                        ON A7.CODEMP = A6.CODEMP AND A7.CODFIRMA = A6.CODFIRMA AND A7.ANO = A6.ANO AND A7.MES = A6.MES AND A7.CGFUNCAO = A6.CODFUN 
                        LEFT JOIN HistoricoVagas HV
	                        ON HV.Codfun = A6.CODFUN AND HV.CodEmp = A6.Codemp AND HV.CodFirma = A6.CODFIRMA AND HV.TipoAlteracao = 1 
                        WHERE A7.CODEMP = {0}  
	                        AND A7.Codfirma = {1}  
	                        AND A7.ANO = {2}  
	                        AND A7.MES = {3}
	                        AND A7.ATIVID = 0
                            AND (A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL)  
	                        AND A6.PROVIMENTO = 5
	                        AND A6.ExercicioAtividade = 3
                            AND T.admissaoTemporariaSemProcessoSeletivo = 1 {4}", CadSis.CodEmp, CadSis.CodFirma, CadSis.Ano, CadSis.Mes, sql))
            ' Dapper fills properties by column alias, ignoring case. PrazoMaximoContratacao is
            ' the day count from admission to the fixed-term date: admission on the 1st and term
            ' on the 31st of the same month give 30. FundamentoLegal is the act type's name, a
            ' space, then number/year: type 6, number 45, year Y gives "Lei 45/Y". It becomes NULL
            ' when no act or vacancy history matches, which later stops XML generation.
            Dim listMontada As List(Of ContTempSemProcSel) = Result.ToList
            ' The progress bar restarts here for the database rows. Each row adds one, so the bar
            ' ends full.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = listMontada.Count

            For Each resultado As ContTempSemProcSel In listMontada
                ' A new record is built rather than reusing resultado. Municipality and entity
                ' come from CadSis instead of the query, and the status is set to Pendente so that
                ' XML generation picks it up.
                Dim processoSeletivo As New ContTempSemProcSel

                processoSeletivo.Image = My.Resources.warning

                processoSeletivo.Municipio = CadSis.CodMunicipio
                processoSeletivo.Entidade = CadSis.CodEntidade
                processoSeletivo.EntidadeDescricao = CadSis.NomeEntidade
                ' The court function code wins when present. For example, CodigoTCE "" with
                ' CGFUNCAO "12" gives CodigoFuncao "12", while CodigoTCE "7" gives "7".
                If IsNothing(resultado.CodigoTCE) OrElse resultado.CodigoTCE = "" Then
                    processoSeletivo.CodigoFuncao = resultado.CodigoFuncao
                Else
                    processoSeletivo.CodigoFuncao = resultado.CodigoTCE
                End If
                ' Decree and agreement fields are cleared. The XML then omits numeroDecreto,
                ' dataDecreto, dataConvenio, numeroConvenio and nomeConvenente for these records,
                ' and the decree pair check passes because both parts are absent.
                processoSeletivo.numeroDecreto = Nothing
                processoSeletivo.dataDecreto = Nothing
                processoSeletivo.prazoMaximoContratacao = resultado.prazoMaximoContratacao
                processoSeletivo.fundamentoLegal = resultado.fundamentoLegal
                processoSeletivo.cpfContratado = resultado.cpfContratado
                processoSeletivo.nomeContratado = resultado.nomeContratado
                processoSeletivo.PIS = resultado.PIS
                If Not resultado.dataInicio Is Nothing Then
                    ' Round-tripping through the current culture's short date string drops the
                    ' time of day, leaving midnight of the same date.
                    processoSeletivo.dataInicio = CDate(resultado.dataInicio.Value.ToShortDateString)
                End If
                If Not resultado.dataTermino Is Nothing Then
                    processoSeletivo.dataTermino = CDate(resultado.dataTermino.Value.ToShortDateString)
                End If
                processoSeletivo.houveEntregaDeclaracaoBens = resultado.houveEntregaDeclaracaoBens
                processoSeletivo.dataConvenio = Nothing
                processoSeletivo.numeroConvenio = Nothing
                processoSeletivo.nomeConvenente = Nothing
                processoSeletivo.CpfResponsavelContratacao = resultado.CpfResponsavelContratacao
                processoSeletivo.Image = My.Resources.warning
                processoSeletivo.Status = Status.Pendente
                processoSeletivo.StatusDescricao = Status.Pendente.ToString

                ' Database records go after the CSV rows. Nothing here removes a hire that also
                ' appears in the CSV, so both can be listed.
                processoSeletivoList.Add(processoSeletivo)
                processoSeletivo = New ContTempSemProcSel
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next
            Return processoSeletivoList
        Catch ex As Exception
            MsgBox("Erro ao Verificar registros de Contratação de Temporários sem Processo Seletivo. Favor informar a MILELOR Sistemas!", MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rebinds the grid to the list and sets up its columns. Columns are cleared first so the grid
    ''' rebuilds them from ContTempSemProcSel's properties when the new DataSource is set. Each name
    ''' looked up afterwards must match a property. An unknown name returns no column, and setting
    ''' its Caption throws, which this method does not catch.
    ''' </summary>
    Public Shared Sub ArrumaGrid(processoSeletivoList As List(Of ContTempSemProcSel))
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()
        ' Rows are ordered by the Status enum's underlying value, and ties keep their list order.
        ' The grid is bound to a new list, so adding to or removing from processoSeletivoList
        ' later is not reflected until this method runs again. The record objects themselves are
        ' shared.
        MdiPrincipal.CSVGridControl.DataSource = processoSeletivoList.OrderBy(Function(x) x.Status).ToList()
        ' The Image column is a narrow, fixed, locked icon column. It can't be edited, grouped,
        ' sorted, filtered, moved, resized or hidden by the user.
        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowGroup =
        DevExpress.Utils.DefaultBoolean.False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowIncrementalSearch = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowShowHide = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.ReadOnly = True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsFilter.AllowAutoFilter = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsFilter.AllowFilter = False

        ' Columns with an empty caption are hidden but stay in the data source. The record still
        ' carries the value, for example for XML generation.
        MdiPrincipal.CSVGridView.Columns("Municipio").Caption = ""
        MdiPrincipal.CSVGridView.Columns("Municipio").Width = 100
        MdiPrincipal.CSVGridView.Columns("Municipio").Visible = False
        MdiPrincipal.CSVGridView.Columns("Municipio").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Municipio").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Entidade").Caption = ""
        MdiPrincipal.CSVGridView.Columns("Entidade").Width = 100
        MdiPrincipal.CSVGridView.Columns("Entidade").Visible = False
        MdiPrincipal.CSVGridView.Columns("Entidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Entidade").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("EntidadeDescricao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("EntidadeDescricao").Width = 100
        MdiPrincipal.CSVGridView.Columns("EntidadeDescricao").Visible = False
        MdiPrincipal.CSVGridView.Columns("EntidadeDescricao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("EntidadeDescricao").OptionsColumn.AllowMove = False

        ' The visible columns are read-only and can't be moved, so the grid only displays data.
        MdiPrincipal.CSVGridView.Columns("nomeContratado").Caption = "Nome"
        MdiPrincipal.CSVGridView.Columns("nomeContratado").Width = 250
        MdiPrincipal.CSVGridView.Columns("nomeContratado").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("nomeContratado").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("cpfContratado").Caption = "CPF"
        MdiPrincipal.CSVGridView.Columns("cpfContratado").Width = 100
        MdiPrincipal.CSVGridView.Columns("cpfContratado").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("cpfContratado").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CpfResponsavelContratacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelContratacao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelContratacao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelContratacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelContratacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("fundamentoLegal").Caption = "Fundamento Legal"
        MdiPrincipal.CSVGridView.Columns("fundamentoLegal").Width = 200
        MdiPrincipal.CSVGridView.Columns("fundamentoLegal").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("fundamentoLegal").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("PIS").Caption = "PIS"
        MdiPrincipal.CSVGridView.Columns("PIS").Width = 100
        MdiPrincipal.CSVGridView.Columns("PIS").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("PIS").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("dataInicio").Caption = "Data Inicio"
        MdiPrincipal.CSVGridView.Columns("dataInicio").Width = 100
        MdiPrincipal.CSVGridView.Columns("dataInicio").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("dataInicio").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("dataTermino").Caption = "Data Termino"
        MdiPrincipal.CSVGridView.Columns("dataTermino").Width = 100
        MdiPrincipal.CSVGridView.Columns("dataTermino").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("dataTermino").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("houveEntregaDeclaracaoBens").Caption = "Houve Entrega Declaração Bens"
        MdiPrincipal.CSVGridView.Columns("houveEntregaDeclaracaoBens").Width = 200
        MdiPrincipal.CSVGridView.Columns("houveEntregaDeclaracaoBens").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("houveEntregaDeclaracaoBens").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("dataDecreto").Caption = "Data Decreto"
        MdiPrincipal.CSVGridView.Columns("dataDecreto").Width = 100
        MdiPrincipal.CSVGridView.Columns("dataDecreto").Visible = False
        MdiPrincipal.CSVGridView.Columns("dataDecreto").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("dataDecreto").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("dataConvenio").Caption = "Data Convenio"
        MdiPrincipal.CSVGridView.Columns("dataConvenio").Width = 100
        MdiPrincipal.CSVGridView.Columns("dataConvenio").Visible = False
        MdiPrincipal.CSVGridView.Columns("dataConvenio").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("dataConvenio").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoFuncao").Caption = "Código Função"
        MdiPrincipal.CSVGridView.Columns("CodigoFuncao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Caption = "Código TCE"
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("prazoMaximoContratacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("prazoMaximoContratacao").Width = 100
        MdiPrincipal.CSVGridView.Columns("prazoMaximoContratacao").Visible = False
        MdiPrincipal.CSVGridView.Columns("prazoMaximoContratacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("prazoMaximoContratacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoEntidade").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoEntidade").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoEntidade").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidade").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoMunicipio").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipio").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipio").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipio").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipio").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("numeroDecreto").Caption = "Número Decreto"
        MdiPrincipal.CSVGridView.Columns("numeroDecreto").Width = 100
        MdiPrincipal.CSVGridView.Columns("numeroDecreto").Visible = False
        MdiPrincipal.CSVGridView.Columns("numeroDecreto").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("numeroDecreto").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("numeroConvenio").Caption = "Número Convenio"
        MdiPrincipal.CSVGridView.Columns("numeroConvenio").Width = 100
        MdiPrincipal.CSVGridView.Columns("numeroConvenio").Visible = False
        MdiPrincipal.CSVGridView.Columns("numeroConvenio").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("numeroConvenio").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("nomeConvenente").Caption = ""
        MdiPrincipal.CSVGridView.Columns("nomeConvenente").Width = 100
        MdiPrincipal.CSVGridView.Columns("nomeConvenente").Visible = False
        MdiPrincipal.CSVGridView.Columns("nomeConvenente").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("nomeConvenente").OptionsColumn.AllowMove = False

        ' Status is hidden, yet the row order from the binding above follows it, and the Image
        ' column shows it visually.
        MdiPrincipal.CSVGridView.Columns("Status").Caption = ""
        MdiPrincipal.CSVGridView.Columns("Status").Width = 100
        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("Status").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Status").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Width = 100
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Visible = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").OptionsColumn.AllowMove = False
    End Sub

    ''' <summary>
    ''' Replaces CadSis.dtInconsistentes and CadSis.dtErro with fresh tables holding untyped
    ''' (string) columns, dropping anything they held. It returns True unless building them throws,
    ''' in which case a message is shown and False is returned.
    ''' </summary>
    Public Function VerificaErro(processoSeletivoList As List(Of ContTempSemProcSel)) As Boolean
        Try
            CadSis.dtInconsistentes = New DataTable
            CadSis.dtInconsistentes.Columns.Add("Numero")
            CadSis.dtInconsistentes.Columns.Add("Ano")
            CadSis.dtInconsistentes.Columns.Add("Tipo")
            CadSis.dtInconsistentes.Columns.Add("DataP")
            CadSis.dtInconsistentes.Columns.Add("DataV")

            CadSis.dtErro = New DataTable
            CadSis.dtErro.Columns.Add("Codigo")
            CadSis.dtErro.Columns.Add("Descricao")
            CadSis.dtErro.Columns.Add("Erro")
            Application.DoEvents()
            Return True
        Catch ex As Exception
            MsgBox("Erro ao Verificar registros de Atos Normativos. Favor informar a MILELOR Sistemas!", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Marks a hire in TrabalhadorAdmissao so that a later LerBase call can find it. It returns
    ''' True when at least one row was inserted. When several AFPAI09 rows share the CPF, each gets
    ''' a row. Any database error, such as a key clash, is swallowed and reported as False.
    ''' </summary>
    Public Function Insert(processo As ContTempSemProcSel) As Boolean
        Try
            ' The record's properties act as the parameter template, so
            ' @houveEntregaDeclaracaoBens, @dataTermino and @cpfContratado come straight from
            ' processo. CodEmp and CodFirma are added from CadSis.
            Dim parametros As New DynamicParameters(processo)
            ' Only the parameters named in the statement are sent, so the record's Image is not.
            parametros.RemoveUnused = True
            parametros.Add("CodEmp", CadSis.CodEmp)
            parametros.Add("CodFirma", CadSis.CodFirma)
            ' The hire goes to TrabalhadorAdmissao, where LerBase reads it, for the register's
            ' employee with the hired CPF. Nothing is written, and False comes back, when the
            ' register lacks the CPF.
            If banco.Execute("INSERT INTO TrabalhadorAdmissao (CODEMP,CODFIRMA,CHAPA,houveEntregaDeclaracaoBens,DataPrazoDeterminado,admissaoTemporariaSemProcessoSeletivo) SELECT CODEMP,CODFIRMA,CHAPA,@houveEntregaDeclaracaoBens,@dataTermino,1 FROM AFPAI09 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND CPF = @cpfContratado", parametros) = 0 Then Return False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes every Pendente record of the list into one XML file, then validates the file and
    ''' opens its folder. Each record is checked in turn. The first failing rule shows a message
    ''' naming the hire and ends the method. The file is written only after the loop, so a failure
    ''' leaves no new file. Records marked Enviado or Inconsistente are never written.
    ''' </summary>
    Public Shared Sub ContratacaoTemporariosSemProcessoSeletivoXML(ByVal processoSeletivoList As List(Of ContTempSemProcSel))
        Try
            Dim processoSeletivos As List(Of ContTempSemProcSel) =
                processoSeletivoList.Where(Function(x) x.Status = Status.Pendente).ToList()

            ' With nothing pending, the user is told the data were already generated, and no month
            ' check or file happens.
            If processoSeletivos.Count = 0 Then
                MsgBox("Os dados já foram gerados!", MsgBoxStyle.Information)
                Exit Sub
            End If

            ' Generation is allowed only when CadSis.Mes is 4, 8 or 12. Any other month stops here
            ' before any path is built.
            If Not CadSis.Mes = 4 AndAlso
               Not CadSis.Mes = 8 AndAlso
               Not CadSis.Mes = 12 Then
                MsgBox("A Contratação de Temporários sem Processo Seletivo deve ser gerada somente nos meses 4, 8 ou 12.",
                   MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim sb As New System.Text.StringBuilder
            ' The name carries today's date, so a second run on the same day overwrites the
            ' earlier file, since the writer below does not append.
            Dim NomeXML As String =
                "ContratacaoTemporariosSemProcessoSeletivoXML-" &
                Today.ToString("dd-MM-yyyy") &
                ".xml"
            ' The entity name and year become folder names as they are. CadSis.VerificaCaminho is
            ' called with this folder before the file is written.
            Dim CaminhoXML As String =
                CadSis.CaminhoB & "\Audesp\" & CadSis.NomeEntidade & "\ContratacaoTemporariosSemProcessoSeletivo\" & CadSis.Ano & "\"

            CadSis.VerificaCaminho(CaminhoXML)

            Dim fullPath As String = System.IO.Path.Combine(CaminhoXML, NomeXML)

            ' The progress bar's maximum is the pending count, and it advances once per record
            ' appended.
            With MdiPrincipal
                .lblTexto.Text = "Gerando XML da Contratação de Temporários sem Processo Seletivo..."
                .BarraCarregamento.EditValue = 0
                .BarraCarregamento.Properties.Maximum = processoSeletivos.Count

                ' The declared ISO-8859-1 must match the encoding of the StreamWriter below.
                ' Changing one without the other would make the file disagree with its own header.
                sb.AppendLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")
                sb.AppendLine("<ctsps:ContratacaoTemporariosSemProcessoSeletivo ")
                sb.AppendLine("    xmlns:ctsps=""http://www.tce.sp.gov.br/audesp/xml/contratacaotemporariossemprocessoseletivo""")
                sb.AppendLine("    xmlns:gen=""http://www.tce.sp.gov.br/audesp/xml/generico""")
                sb.AppendLine("    xmlns:ap=""http://www.tce.sp.gov.br/audesp/xml/atospessoal""")
                sb.AppendLine("    xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""")
                ' The year in the schema file name comes from CadSis.Ano, the same file the
                ' validation step looks for.
                sb.AppendLine("    xsi:schemaLocation=""http://www.tce.sp.gov.br/audesp/xml/contratacaotemporariossemprocessoseletivo ../admissao/AUDESP_CONTRATACAO_TEMPORARIOS_SEM_PROCESSO_SELETIVO_" &
                              CadSis.Ano & "_A.XSD"">")
                sb.AppendLine("    <ctsps:Descritor>")
                sb.AppendLine("        <gen:AnoExercicio>" & CadSis.Ano & "</gen:AnoExercicio>")
                sb.AppendLine("        <gen:TipoDocumento>Contratação de Temporários sem Processo Seletivo</gen:TipoDocumento>")
                sb.AppendLine("        <gen:Entidade>" & CadSis.CodEntidade & "</gen:Entidade>")
                sb.AppendLine("        <gen:Municipio>" & CadSis.CodMunicipio & "</gen:Municipio>")
                sb.AppendLine("        <gen:DataCriacaoXML>" & Now.ToString("yyyy-MM-dd") & "</gen:DataCriacaoXML>")
                sb.AppendLine("        <gen:MesExercicio>" & CadSis.Mes & "</gen:MesExercicio>")
                sb.AppendLine("    </ctsps:Descritor>")
                sb.AppendLine("    <ctsps:ListaContratacoes>")

                ' The checks run in a fixed order: function code, name, CPFs, dates, declaration
                ' flag, term, legal basis, then decree. The message shown is for the first rule
                ' the record breaks.
                For Each processoSeletivo In processoSeletivos
                    Dim codigoFuncaoValidado As String = Convert.ToString(processoSeletivo.CodigoFuncao).Trim()
                    If String.IsNullOrWhiteSpace(codigoFuncaoValidado) Then
                        MsgBox("Código da função não informado. Contratado: " & Convert.ToString(processoSeletivo.nomeContratado), MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    Dim nomeContratadoValidado As String = Convert.ToString(processoSeletivo.nomeContratado).Trim()
                    If String.IsNullOrWhiteSpace(nomeContratadoValidado) Then
                        MsgBox("Nome do contratado não informado.", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    ' A name of 256 characters or more, counted after trimming, stops generation.
                    If nomeContratadoValidado.Length > 255 Then
                        MsgBox("O nome do contratado possui mais de 255 caracteres. Nome: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    ' Punctuation is stripped before the length test. For example,
                    ' "111.222.333-44" becomes "11122233344", which has 11 digits and passes,
                    ' while "111.222.333" gives 9 digits and stops.
                    Dim cpfContratadoValidado As String = SomenteNumeros(Convert.ToString(processoSeletivo.cpfContratado))
                    If cpfContratadoValidado.Length <> 11 Then
                        MsgBox("CPF inválido para o contratado " & nomeContratadoValidado & ".", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    ' The responsible person's CPF comes from the query's subquery, the highest
                    ' Codigo in ResponsavelInformacoesEletronica. It is therefore the same for
                    ' every record from LerBase.
                    Dim cpfResponsavelContratacaoValidado As String = SomenteNumeros(Convert.ToString(processoSeletivo.CpfResponsavelContratacao))
                    If cpfResponsavelContratacaoValidado.Length <> 11 Then
                        MsgBox("CPF do responsável pela contratação inválido. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    ' PIS/PASEP is optional. Only its digits are kept, and the element is omitted
                    ' below when none remain.
                    Dim pisPasepValidado As String =
                    SomenteNumeros(Convert.ToString(processoSeletivo.PIS))

                    ' A Nothing date fails IsDate, so both dates are required.
                    If Not IsDate(processoSeletivo.dataInicio) Then
                        MsgBox("Data de início inválida. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    Dim dataInicioValidada As Date =
                    processoSeletivo.dataInicio.Value.Date

                    If Not IsDate(processoSeletivo.dataTermino) Then
                        MsgBox("Data de término não informada ou inválida. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    Dim dataTerminoValidada As Date =
                    processoSeletivo.dataTermino.Value.Date

                    ' Equal start and end dates are allowed. Only an end before the start stops
                    ' generation.
                    If dataTerminoValidada < dataInicioValidada Then
                        MsgBox("A data de término não pode ser anterior à data de início. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    ' Trimming and upper-casing let " s " or "n" pass as "S" or "N". Anything
                    ' else, including an empty value, stops generation.
                    Dim houveEntregaDeclaracaoBensValidada As String =
                    Convert.ToString(processoSeletivo.houveEntregaDeclaracaoBens).Trim().ToUpper()

                    If houveEntregaDeclaracaoBensValidada <> "S" AndAlso
                     houveEntregaDeclaracaoBensValidada <> "N" Then

                        MsgBox("O campo de entrega da declaração de bens deve ser S ou N. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    ' The value's text must parse as an Integer. For example, "30" becomes 30,
                    ' while "30,5" or an empty value stops generation.
                    Dim prazoMaximoContratacaoValidado As Integer
                    If Not Integer.TryParse(Convert.ToString(processoSeletivo.prazoMaximoContratacao),
                                            prazoMaximoContratacaoValidado) Then

                        MsgBox("Prazo máximo da contratação inválido. Informe um número inteiro. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    If prazoMaximoContratacaoValidado < 0 Then
                        MsgBox("O prazo máximo da contratação não pode ser negativo. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    ' The legal basis is required and limited to 1000 characters after trimming.
                    ' LerBase leaves it Nothing when no act matched.
                    Dim fundamentoLegalValidado As String =
                    Convert.ToString(processoSeletivo.fundamentoLegal).Trim()

                    If String.IsNullOrWhiteSpace(fundamentoLegalValidado) Then
                        MsgBox("Fundamento legal não informado. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    If fundamentoLegalValidado.Length > 1000 Then
                        MsgBox("O fundamento legal possui mais de 1000 caracteres. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    Dim numeroDecretoValidado As String =
                    Convert.ToString(processoSeletivo.numeroDecreto).Trim()

                    ' Decree number and date are all-or-nothing. Xor is true when exactly one is
                    ' present, so a number without a date stops generation. When both are missing,
                    ' neither element is written.
                    Dim decretoInformado As Boolean =
                        Not String.IsNullOrWhiteSpace(numeroDecretoValidado)

                    Dim dataDecretoInformada As Boolean =
                        processoSeletivo.dataDecreto IsNot Nothing AndAlso
                        IsDate(processoSeletivo.dataDecreto)

                    If decretoInformado Xor dataDecretoInformada Then
                        MsgBox("O número e a data do decreto devem ser informados juntos. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    If numeroDecretoValidado.Length > 255 Then
                        MsgBox("O número do decreto possui mais de 255 caracteres. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    sb.AppendLine("        <ctsps:Contratacao>")
                    sb.AppendLine("            <ctsps:DadosContratacao>")
                    ' Free-text values go through EscaparXML. Digit-only CPFs, integers and
                    ' yyyy-MM-dd dates are appended as they are because they contain no markup
                    ' characters.
                    sb.AppendLine("                <ctsps:codigoFuncao>" & EscaparXML(codigoFuncaoValidado) & "</ctsps:codigoFuncao>")

                    If decretoInformado AndAlso dataDecretoInformada Then
                        sb.AppendLine("                <ctsps:numeroDecreto>" &
                        EscaparXML(numeroDecretoValidado) &
                        "</ctsps:numeroDecreto>")

                        sb.AppendLine("                <ctsps:dataDecreto>" &
                        processoSeletivo.dataDecreto.Value.ToString("yyyy-MM-dd") &
                        "</ctsps:dataDecreto>")
                    End If

                    sb.AppendLine("                <ctsps:prazoMaximoContratacao>" & prazoMaximoContratacaoValidado & "</ctsps:prazoMaximoContratacao>")
                    sb.AppendLine("                <ctsps:fundamentoLegal>" & EscaparXML(fundamentoLegalValidado) & "</ctsps:fundamentoLegal>")
                    sb.AppendLine("            </ctsps:DadosContratacao>")
                    sb.AppendLine("            <ctsps:Contratados>")
                    sb.AppendLine("                <ctsps:Contratado>")
                    ' Both CPF elements carry the fixed attribute Tipo="02" and wrap the 11-digit
                    ' number in gen:Numero.
                    sb.AppendLine("                    <ctsps:cpfContratado Tipo=""02"">")
                    sb.AppendLine("                        <gen:Numero>" & cpfContratadoValidado & "</gen:Numero>")
                    sb.AppendLine("                    </ctsps:cpfContratado>")
                    sb.AppendLine("                    <ctsps:nomeContratado>" & EscaparXML(nomeContratadoValidado) & "</ctsps:nomeContratado>")

                    If Not String.IsNullOrWhiteSpace(pisPasepValidado) Then
                        sb.AppendLine("                    <ctsps:pisPasep>" & pisPasepValidado & "</ctsps:pisPasep>")
                    End If

                    sb.AppendLine("                    <ctsps:dataInicio>" & dataInicioValidada.ToString("yyyy-MM-dd") & "</ctsps:dataInicio>")
                    sb.AppendLine("                    <ctsps:dataTermino>" & dataTerminoValidada.ToString("yyyy-MM-dd") & "</ctsps:dataTermino>")
                    sb.AppendLine("                    <ctsps:houveEntregaDeclaracaoBens>" & houveEntregaDeclaracaoBensValidada & "</ctsps:houveEntregaDeclaracaoBens>")

                    ' The agreement date is written only when present and a valid date. LerBase
                    ' leaves it Nothing, so its records omit it.
                    If processoSeletivo.dataConvenio IsNot Nothing AndAlso
                   IsDate(processoSeletivo.dataConvenio) Then

                        sb.AppendLine("                    <ctsps:dataConvenio>" & processoSeletivo.dataConvenio.Value.ToString("yyyy-MM-dd") & "</ctsps:dataConvenio>")
                    End If

                    Dim numeroConvenioValidado As String =
                    Convert.ToString(processoSeletivo.numeroConvenio).Trim()

                    ' These length checks run after part of this record is already in sb. Stopping
                    ' still loses nothing on disk, because the file is written only after the
                    ' loop.
                    If numeroConvenioValidado.Length > 255 Then
                        MsgBox("O número do convênio possui mais de 255 caracteres. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    If Not String.IsNullOrWhiteSpace(numeroConvenioValidado) Then
                        sb.AppendLine("                    <ctsps:numeroConvenio>" & EscaparXML(numeroConvenioValidado) & "</ctsps:numeroConvenio>")
                    End If

                    Dim nomeConvenenteValidado As String =
                    Convert.ToString(processoSeletivo.nomeConvenente).Trim()

                    If nomeConvenenteValidado.Length > 255 Then
                        MsgBox("O nome do convenente possui mais de 255 caracteres. Contratado: " & nomeContratadoValidado, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    If Not String.IsNullOrWhiteSpace(nomeConvenenteValidado) Then
                        sb.AppendLine("                    <ctsps:nomeConvenente>" & EscaparXML(nomeConvenenteValidado) & "</ctsps:nomeConvenente>")
                    End If

                    sb.AppendLine("                    <ctsps:cpfResponsavelContratacao Tipo=""02"">")
                    sb.AppendLine("                        <gen:Numero>" & cpfResponsavelContratacaoValidado & "</gen:Numero>")
                    sb.AppendLine("                    </ctsps:cpfResponsavelContratacao>")
                    sb.AppendLine("                </ctsps:Contratado>")
                    sb.AppendLine("            </ctsps:Contratados>")
                    sb.AppendLine("        </ctsps:Contratacao>")

                    ' EditValue is read back as Integer before adding, so the bar shows one step
                    ' per finished record.
                    .BarraCarregamento.EditValue =
                    CType(.BarraCarregamento.EditValue, Integer) + 1
                Next

                ' The closing tags must stay in step with the opening ones written before the
                ' loop. The element nesting is built by hand, not by an XML writer.
                sb.AppendLine("     </ctsps:ListaContratacoes>")
                sb.AppendLine(" </ctsps:ContratacaoTemporariosSemProcessoSeletivo>")

                ' The file is overwritten and encoded as ISO-8859-1. Characters that code page
                ' lacks are written as "?" by the encoding's default replacement.
                Using writer As New System.IO.StreamWriter(fullPath,
                                                   False,
                                                   System.Text.Encoding.GetEncoding("ISO-8859-1"))

                    writer.Write(sb.ToString())

                End Using

                ' The XSD is looked up in the current user's coletor folder for CadSis.Ano, the
                ' same file named in schemaLocation. When it is missing, the generated file stays
                ' on disk unvalidated. The text returned by ValidaXML is shown as
                ' errors, and an empty result counts as valid.
                If File.Exists("C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\admissao\AUDESP_CONTRATACAO_TEMPORARIOS_SEM_PROCESSO_SELETIVO_" & CadSis.Ano & "_A.XSD") Then
                    Dim Erros As String = CadSis.ValidaXML(fullPath, "C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\admissao\AUDESP_CONTRATACAO_TEMPORARIOS_SEM_PROCESSO_SELETIVO_" & CadSis.Ano & "_A.XSD")
                    If Not Erros = "" Then
                        MsgBox(Erros, MsgBoxStyle.Exclamation)
                        .lblTexto.Text = "Arquivo XML gerado com erros!"
                    Else
                        MsgBox("Arquivo XML gerado com sucesso!", MsgBoxStyle.Information)
                        .lblTexto.Text = "Arquivo XML gerado com sucesso!"
                    End If
                Else
                    MsgBox("Não foi possível validar o arquivo XML. O arquivo foi gerado, mas pode possuir erros em sua estrutura! Favor verificar o campo 'Caminho XSD Coletor' na tela de Parâmetros Audesp.", MsgBoxStyle.Exclamation)
                    .lblTexto.Text = "Arquivo XML gerado, mas não validado!"
                End If
                ' The output folder opens maximized in Explorer whether validation passed,
                ' reported errors or was skipped. The quotes let paths with spaces open correctly.
                Shell(("explorer.exe " & """" & CaminhoXML & """"), AppWinStyle.MaximizedFocus)
            End With

        Catch ex As Exception
            ' Any unexpected exception, for example while writing the file or starting Explorer,
            ' ends generation with its message. The file may or may not exist by then, depending
            ' on where it failed.
            MsgBox("Erro ao gerar XML:" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Escapes the five XML special characters so free text can't break the element it sits in. For
    ''' example, Tom &amp; Jerry's becomes Tom &amp;amp; Jerry&amp;apos;s.
    ''' </summary>
    Private Shared Function EscaparXML(valor As String) As String
        If String.IsNullOrEmpty(valor) Then Return String.Empty
        ' "&" is replaced first. Done later, the "&" inside "&lt;" would be escaped again, so "<"
        ' would come out as "&amp;lt;". Null or empty input gives an empty string.
        Return valor.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&apos;")
    End Function

    ''' <summary>
    ''' Keeps only the characters Char.IsDigit accepts, in order. For example, "(11) 222-33" gives
    ''' "1122233". Null, empty or whitespace-only input gives an empty string, which the CPF checks
    ''' reject and the PIS element skips.
    ''' </summary>
    Private Shared Function SomenteNumeros(valor As String) As String
        If String.IsNullOrWhiteSpace(valor) Then Return String.Empty
        Return New String(valor.Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function

End Class
