' Builds a list of simplified selection process records for display and for export to an XML file.
' LerCSV turns each data row of a semicolon-separated file into a record marked Enviado or
' Inconsistente. LerBase appends Pendente records drawn from the database to whatever list it is
' given, so one list can hold both sources. ArrumaGrid binds such a list to the main form's grid,
' sorted by status. ProcessoSeletivoSimplificadoXML exports only the Pendente records, checking
' the header fields and the function list before it writes and validates the file.
Imports System.ComponentModel
Imports System.Security.Principal
Imports System.Net.Mail
Imports System.IO
Imports System.Text
Imports Dapper
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Inherits Connection; the banco and Banco objects used by the queries below are not declared in
''' this class. Most methods read the period, company and entity values from the shared CadSis
''' object, and they drive the progress bar and labels on MdiPrincipal.
''' </summary>
Public Class ProcessoSeletivoSimplificadoBusiness
    Inherits Connection

    ''' <summary>
    ''' Reads the file last chosen in MdiPrincipal.OpenFileDialog1 and returns one record for each
    ''' data row. It returns Nothing when the file cannot be opened or read; in that case it shows a
    ''' message instead of throwing.
    ''' </summary>
    Function LerCSV() As List(Of ProcessoSeletivoSimplificado)

        Try
            Dim processoList As New List(Of ProcessoSeletivoSimplificado)
            ' The path comes from the dialog's FileName, so the dialog must already hold a chosen
            ' file. An empty name makes FileInfo throw, and the outer catch handles it.
            Dim arquivoCSV As New System.IO.FileInfo(MdiPrincipal.OpenFileDialog1.FileName)
            Dim reader As FileIO.TextFieldParser

            ' Encoding.Default decodes the file with the machine's default code page, so accented
            ' town names depend on that setting.
            reader = New FileIO.TextFieldParser(arquivoCSV.FullName, System.Text.Encoding.Default)
            reader.TextFieldType = FileIO.FieldType.Delimited
            reader.Delimiters = New String() {";"}
            ' With quoted fields enabled, a quoted value may contain a semicolon without being
            ' split into two fields.
            reader.HasFieldsEnclosedInQuotes = True
            Dim currentRow As String()
            Dim processoSeletivo As ProcessoSeletivoSimplificado
            Dim enviado As Integer

            ' The progress bar goes up once for every physical record read, including skipped
            ' header and blank rows. The caller must set its Maximum to match.
            While Not reader.EndOfData
                Try
                    ' An error on one row, such as one with fewer than six fields, drops only that
                    ' row. The loop then continues with the next line.
                    currentRow = reader.ReadFields()
                    ' Skips the report title row, the column header row (first cell "Município")
                    ' and rows whose first cell is empty. Every other row is treated as data, with
                    ' column 0 as the town and column 1 as the entity description.
                    If currentRow(0) <> "Cadastro de Processo Seletivo Simplificado" And currentRow(0) <> "Município" And currentRow(0) <> "" Then

                        processoSeletivo = New ProcessoSeletivoSimplificado
                        processoSeletivo.Municipio = currentRow(0)
                        processoSeletivo.EntidadeDescricao = currentRow(1)

                        ' Column 5 decides the status. An empty cell marks the row as not sent
                        ' (Inconsistente) and any text marks it as sent. For example, a row ending
                        ' ";;" gives Inconsistente.
                        If currentRow(5) = "" Then
                            enviado = 0
                        Else
                            enviado = 1
                        End If

                        ' Lets the form repaint and handle input during long files. Event handlers
                        ' may run here, in the middle of the loop.
                        Application.DoEvents()

                        If enviado = 0 Then 'Inconsistente
                            processoSeletivo.Status = EnumHelper.Status.Inconsistente
                            processoSeletivo.StatusDescricao = EnumHelper.Status.Inconsistente.ToString
                            processoSeletivo.Image = My.Resources.cancel_blue

                            ' CadSis.Total counts the inconsistent rows across calls. Both
                            ' branches add one, so a count of 0 becomes 1 and a count of 4 becomes
                            ' 5. The count is never reset here.
                            If CadSis.Total = 0 Then
                                CadSis.Total = 1
                            Else
                                CadSis.Total = CadSis.Total + 1
                            End If
                        ElseIf enviado = 1 Then 'Enviado
                            processoSeletivo.Status = EnumHelper.Status.Enviado
                            processoSeletivo.StatusDescricao = EnumHelper.Status.Enviado.ToString
                            processoSeletivo.Image = My.Resources.ok
                        End If

                        ' Only rows that pass the header filter reach the list. Rows that throw,
                        ' for example by having fewer than six fields, are never added.
                        processoList.Add(processoSeletivo)
                        processoSeletivo = New ProcessoSeletivoSimplificado
                    End If
                Catch ex As Exception
                End Try

                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            End While
            ' The reader is closed only on this normal path; an exception outside the per-row
            ' catch leaves the method through the outer catch before this point.
            reader.Close()

            Application.DoEvents()
            ' Hides the loading indicator after parsing. The outer catch does not hide it on
            ' failure.
            MdiPrincipal.pbLoading.Visible = False

            Return processoList

        Catch ex As Exception
            ' Any failure outside the per-row try, such as a missing file, ends here. Callers must
            ' handle a Nothing result rather than an empty list.
            MsgBox("Erro ao Ler CSV de Processo Seletivo Simplificado. Favor informar a MILELOR Sistemas!", MsgBoxStyle.Critical)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Appends to processoList one Pendente record per database admission of the current CadSis
    ''' year and month, and returns that same list instance. A Nothing argument makes Add throw; the
    ''' catch then shows a message and returns Nothing.
    ''' </summary>
    Function LerBase(processoList As List(Of ProcessoSeletivoSimplificado)) As List(Of ProcessoSeletivoSimplificado)

        Try
            Dim list As List(Of ProcessoSeletivoSimplificado)

            ' Dapper maps each column alias to the property of the same name and fills @CodEmp,
            ' @CodFirma, @Ano and @Mes from the anonymous object. Rows are kept only when the
            ' worker is active (ATIVID = 0), has no judicial pension flag of 'S', has a position
            ' with ExercicioAtividade = 1, was admitted in the selected month, and belongs to a
            ' contest of type 'Processo Seletivo Simplificado'. The inner join on Concurso
            ' compares columns of T, so admissions with no TrabalhadorAdmissao row are dropped
            ' even though that join is a LEFT JOIN.
            list = banco.Query(Of ProcessoSeletivoSimplificado)("SELECT DISTINCT A9.CHAPA AS Codigo, A9.NOME AS NomeContratado, A9.DTNASC AS DataNascimento, A9.PIS, A9.CPF AS CpfClassificado, A9.RG, A6.CodigoTCE, " &
 "A7.CGFUNCAO AS codigoFuncao, A7.FUNCDESCR AS FuncaoDescricao, A7.FuncaoComissao, A7.DescricaoFComissao AS FuncaoComissaoDescricao, T.DataPrazoDeterminado AS DataTermino, T.IdConcurso, C.ID, C.TIPO, " &
 "CASE C.TIPO WHEN 'Concurso Público Efetivo' THEN 1 WHEN 'Concurso Público Temporário' THEN 2 WHEN 'Processo Seletivo Simplificado' THEN 3 ELSE NULL END AS TipoProcessoSeletivo, " &
 "C.ANO AS AnoProcessoSelecao, C.NUMERO AS NumeroProcessoSelecao, C.DESCRICAO AS DescricaoConcurso, C.DATA, C.VagasEspeciaisAfro, C.VagasEspeciaisDef, C.CodigoFatorArredondamento, " &
 "YEAR (C.DATA) AS AnoPrazoValidadeInic, MONTH (C.DATA) AS MesPrazoValidadeInic, DAY (C.DATA) AS DiaPrazoValidadeInic, YEAR (C.Validade) AS AnoPrazoPrevistoPror, MONTH (C.Validade) AS MesPrazoPrevistoPror, DAY (C.Validade) AS DiaPrazoPrevistoPror, " &
 "C.DataPublicacaoEdital, C.MeioPublicacaoEdital, C.PermiteAtribPontoTitulo, A6.VAGAS AS NumVagasCargoFuncao, C.DataPublicacaoListaClassificacao, C.DataAtoHomologacaoConcurso, C.DataValidadeInicial, C.DataPublicacaoHomologacao, " &
 "( SELECT TOP 1 CPF FROM ResponsavelInformacoesEletronica ORDER BY Codigo DESC ) AS CpfResponsavelHomologacao, C.CodigoResponsavelHomologacao, " &
 "( SELECT AN.CGFUNCAO AS CodigoCargo FROM AFPAI07 AN WHERE AN.CODEMP = A7.CodEmp AND AN.CODFIRMA = A7.CodFirma AND AN.ANO = A7.ANO AND AN.MES = A7.MES AND AN.CHAPA = C.CodigoResponsavelHomologacao ) AS CodigoCargoResponsavelHomologacao, " &
 "T.ClassificacaoConcurso AS OrdemClassificacao, YEAR (C.ProrrogadoData) AS AnodtPrazoProrrogValidade, MONTH (C.ProrrogadoData) AS MesdtPrazoProrrogValidade, DAY (C.ProrrogadoData) AS DiadtPrazoProrrogValidade, C.ProrrogadoData AS DtPublicProrrogConcurso " &
 "FROM AFPAI09 A9 INNER JOIN AFPAI07 A7 ON A9.CODEMP = A7.CODEMP AND A9.CODFIRMA = A7.CODFIRMA AND A9.CHAPA = A7.chapa " &
 "LEFT JOIN TrabalhadorAdmissao T ON T.CODEMP = A7.CODEMP AND T.CODFIRMA = A7.CODFIRMA AND T.CHAPA = A7.CHAPA " &
 "INNER JOIN Concurso C ON T.CODEMP = C.CODEMP AND T.CODFIRMA = C.CODFIRMA AND T.IdConcurso = C.ID " &
 "LEFT JOIN AFPAI06 A6 ON A7.CODEMP = A6.CODEMP AND A7.CODFIRMA = A6.CODFIRMA AND A7.ANO = A6.ANO AND A7.MES = A6.MES AND A7.CGFUNCAO = A6.CODFUN " &
 "LEFT JOIN HistoricoVagas HV ON HV.Codfun = A6.CODFUN AND HV.CodEmp = A6.Codemp AND HV.CodFirma = A6.CODFIRMA AND HV.TipoAlteracao = 1 " &
 "WHERE A7.CODEMP = @CodEmp AND A7.CODFIRMA = @CodFirma AND A7.ANO = @Ano AND A7.MES = @Mes AND A7.ATIVID = 0 " &
 "AND ( A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL ) AND A6.ExercicioAtividade = 1 " &
 "AND YEAR (A7.DTAADMISSAO) = @Ano AND MONTH (A7.DTAADMISSAO) = @Mes AND C.TIPO = 'Processo Seletivo Simplificado'",
 New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).ToList

            ' Resets the progress bar to the number of database rows, replacing whatever maximum
            ' the CSV step used.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = list.Count

            ' Copies only the fields the XML export and the grid use into a new record. Worker
            ' data such as name, CPF and classification are read by the query but not carried
            ' over.
            For Each item In list
                Dim processoSeletivo As New ProcessoSeletivoSimplificado

                processoSeletivo.Image = My.Resources.warning
                ' The entity and the town, both as issuer and as planned entity, come from CadSis
                ' rather than from the database row. Every appended record therefore shares the
                ' same four codes.
                processoSeletivo.Municipio = CadSis.CodMunicipio
                processoSeletivo.Entidade = CadSis.CodEntidade
                processoSeletivo.EntidadeDescricao = CadSis.NomeEntidade
                processoSeletivo.CodigoEntidadePrevista = CadSis.CodEntidade
                processoSeletivo.CodigoMunicipioEntidadePrevista = CadSis.CodMunicipio
                processoSeletivo.numeroProcessoSelecao = item.numeroProcessoSelecao
                processoSeletivo.anoProcessoSelecao = item.anoProcessoSelecao
                processoSeletivo.anoPrazoValidadeInic = item.anoPrazoValidadeInic
                processoSeletivo.mesPrazoValidadeInic = item.mesPrazoValidadeInic
                processoSeletivo.diaPrazoValidadeInic = item.diaPrazoValidadeInic
                processoSeletivo.anoPrazoPrevistoPror = item.anoPrazoPrevistoPror
                processoSeletivo.mesPrazoPrevistoPror = item.mesPrazoPrevistoPror
                processoSeletivo.diaPrazoPrevistoPror = item.diaPrazoPrevistoPror
                ' Round-tripping through ToShortDateString and CDate drops the time of day, so a
                ' value of 14:30 on some day comes back as midnight of that day. Both conversions
                ' use the current culture. A missing value leaves the property at its default.
                If item.dataPublicacaoEdital.HasValue Then
                    processoSeletivo.dataPublicacaoEdital = CDate(item.dataPublicacaoEdital.Value.ToShortDateString)
                End If
                processoSeletivo.meioPublicacaoEdital = item.meioPublicacaoEdital
                processoSeletivo.codigoFuncao = item.codigoFuncao
                processoSeletivo.numVagasCargoFuncao = item.numVagasCargoFuncao

                processoSeletivo.Image = My.Resources.warning
                ' Marking every database row Pendente is what lets the XML export pick these rows
                ' and skip those loaded from the CSV.
                processoSeletivo.Status = EnumHelper.Status.Pendente
                processoSeletivo.StatusDescricao = EnumHelper.Status.Pendente.ToString

                processoList.Add(processoSeletivo)
                processoSeletivo = New ProcessoSeletivoSimplificado

                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1

            Next

            ' Returns the caller's list, now holding the earlier entries followed by the new ones.
            Return processoList

        Catch ex As Exception
            ' Shows the same message as VerificaErro, so the two failures cannot be told apart
            ' from the text alone.
            MsgBox("Erro ao Verificar registros de Processo Seletivo Simplificado. Favor informar a MILELOR Sistemas!", MsgBoxStyle.Critical)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Rebinds the grid to the list and sets caption, width, visibility and editing options column
    ''' by column. Each lookup by name depends on the grid having created a column for that property
    ''' when the data source was assigned.
    ''' </summary>
    Public Shared Sub ArrumaGrid(processoList As List(Of ProcessoSeletivoSimplificado))

        'Limpando as Colunas
        MdiPrincipal.CSVGridView.Columns.Clear()
        ' Clearing the columns and the data source first makes the grid rebuild its columns from
        ' the new list's properties. Without this, columns from an earlier binding would remain.
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()

        ' Sorting by Status keeps rows of the same status together. ToList binds a new list, so
        ' later changes to processoList do not appear in the grid until this method runs again.
        MdiPrincipal.CSVGridControl.DataSource = processoList.OrderBy(Function(x) x.Status).ToList

        ' The status icon column gets a blank caption and a fixed width of 25, and cannot be
        ' edited, moved, hidden, resized, sorted or filtered by the user.
        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowIncrementalSearch = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowShowHide = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.ReadOnly = True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsFilter.AllowAutoFilter = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsFilter.AllowFilter = False

        ' Municipio, Entidade, EntidadeDescricao and the two planned-entity codes are hidden
        ' because every database row carries the same values from CadSis.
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

        MdiPrincipal.CSVGridView.Columns("numVagasCargoFuncao").Caption = "Número Vagas Cargo Função"
        MdiPrincipal.CSVGridView.Columns("numVagasCargoFuncao").Width = 150
        MdiPrincipal.CSVGridView.Columns("numVagasCargoFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("numVagasCargoFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("meioPublicacaoEdital").Caption = "Meio Publicação Edital"
        MdiPrincipal.CSVGridView.Columns("meioPublicacaoEdital").Width = 150
        MdiPrincipal.CSVGridView.Columns("meioPublicacaoEdital").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("meioPublicacaoEdital").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("dataPublicacaoEdital").Caption = "Data Publicação Edital"
        MdiPrincipal.CSVGridView.Columns("dataPublicacaoEdital").Width = 150
        MdiPrincipal.CSVGridView.Columns("dataPublicacaoEdital").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("dataPublicacaoEdital").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("codigoFuncao").Caption = "Código Função"
        MdiPrincipal.CSVGridView.Columns("codigoFuncao").Width = 100
        MdiPrincipal.CSVGridView.Columns("codigoFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("codigoFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("numeroProcessoSelecao").Caption = "Numero Processo Seleção"
        MdiPrincipal.CSVGridView.Columns("numeroProcessoSelecao").Width = 200
        MdiPrincipal.CSVGridView.Columns("numeroProcessoSelecao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("numeroProcessoSelecao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("anoProcessoSelecao").Caption = "Ano Processo Seleção"
        MdiPrincipal.CSVGridView.Columns("anoProcessoSelecao").Width = 200
        MdiPrincipal.CSVGridView.Columns("anoProcessoSelecao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("anoProcessoSelecao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("anoPrazoPrevistoPror").Caption = "Ano Prazo Previsto Prorrogado"
        MdiPrincipal.CSVGridView.Columns("anoPrazoPrevistoPror").Width = 200
        MdiPrincipal.CSVGridView.Columns("anoPrazoPrevistoPror").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("anoPrazoPrevistoPror").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("mesPrazoPrevistoPror").Caption = "Mês Prazo Previsto Prorrogado"
        MdiPrincipal.CSVGridView.Columns("mesPrazoPrevistoPror").Width = 200
        MdiPrincipal.CSVGridView.Columns("mesPrazoPrevistoPror").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("mesPrazoPrevistoPror").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("diaPrazoPrevistoPror").Caption = "Dia Prazo Previsto Prorrogado"
        MdiPrincipal.CSVGridView.Columns("diaPrazoPrevistoPror").Width = 200
        MdiPrincipal.CSVGridView.Columns("diaPrazoPrevistoPror").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("diaPrazoPrevistoPror").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("anoPrazoValidadeInic").Caption = "Ano Prazo Validade Inicial"
        MdiPrincipal.CSVGridView.Columns("anoPrazoValidadeInic").Width = 200
        MdiPrincipal.CSVGridView.Columns("anoPrazoValidadeInic").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("anoPrazoValidadeInic").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("mesPrazoValidadeInic").Caption = "Mês Prazo Validade Inicial"
        MdiPrincipal.CSVGridView.Columns("mesPrazoValidadeInic").Width = 200
        ' Only the year of the initial validity period stays visible. The month and day columns
        ' are hidden, although all three go into the XML.
        MdiPrincipal.CSVGridView.Columns("mesPrazoValidadeInic").Visible = False
        MdiPrincipal.CSVGridView.Columns("mesPrazoValidadeInic").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("mesPrazoValidadeInic").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("diaPrazoValidadeInic").Caption = "Dia Prazo Validade Inicial"
        MdiPrincipal.CSVGridView.Columns("diaPrazoValidadeInic").Width = 200
        MdiPrincipal.CSVGridView.Columns("diaPrazoValidadeInic").Visible = False
        MdiPrincipal.CSVGridView.Columns("diaPrazoValidadeInic").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("diaPrazoValidadeInic").OptionsColumn.AllowMove = False

        ' Status and StatusDescricao are hidden. The row's state is shown only through the Image
        ' column.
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
    ''' Replaces CadSis.dtInconsistentes and CadSis.dtErro with new empty tables and their column
    ''' layouts, discarding any rows they held. It returns True unless creating the tables throws.
    ''' </summary>
    Public Function VerificaErro(processoList As List(Of ProcessoSeletivoSimplificado)) As Boolean

        Try
            ' Every column is added with no type given, so each one holds strings by default.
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
            MsgBox("Erro ao Verificar registros de Processo Seletivo Simplificado. Favor informar a MILELOR Sistemas!", MsgBoxStyle.Critical)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Inserts one row into AtosNormativo and returns False on any failure instead of throwing. The
    ''' caller sees only success or failure, never the error itself.
    ''' </summary>
    Function Insert(processo As ProcessoSeletivoSimplificado) As Boolean

        Try

            Dim Descricao As String = ""
            ' In a custom format the slash is the current culture's date separator, so the stored
            ' text follows the machine's regional settings. The value is placed directly in the
            ' SQL text.
            Dim DataHora As String = Now.ToString("yyyy/MM/dd HH:mm:ss")

            ' Seeding DynamicParameters with the object exposes its public properties as
            ' parameters. The statement also names @Numero, @Ano, @TipoNorma, @DataPublicacao and
            ' @DataVigencia, which must resolve from those properties, or the command fails and
            ' False is returned.
            Dim parametros As New DynamicParameters(processo)
            parametros.Add("CodEmpAtual", CadSis.CodEmp)
            parametros.Add("CodFirmaAtual", CadSis.CodFirma)
            parametros.Add("UsuarioAtual", CadSis.USUARIO)
            parametros.Add("MaquinaAtual", Environment.MachineName)

            ' Descricao is always the empty string, so the Descricao column always receives an
            ' empty value.
            Banco.Execute("INSERT INTO AtosNormativo (CODEMP,CODFIRMA,Numero,Ano,Tipo,Descricao,DataPublicacao,DataVigencia,Usuario,Maquina,DataHora) VALUES(@CodEmpAtual,@CodFirmaAtual,@Numero,@Ano,@TipoNorma,'" & Descricao & "',@DataPublicacao,@DataVigencia,@UsuarioAtual, @MaquinaAtual, '" & DataHora & "')", parametros)

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes one XML file for a single selection process built from the Pendente records, then
    ''' validates it against an XSD if the file exists and opens the output folder. Most rule
    ''' failures throw and are reported by the final catch. Only the empty-list, nothing-pending,
    ''' mixed-process and missing-code checks return early with their own message.
    ''' </summary>
    Public Shared Sub ProcessoSeletivoSimplificadoXML(processoList As List(Of ProcessoSeletivoSimplificado))

        Try

            ' Guards against a Nothing or empty list before any LINQ runs on it.
            If processoList Is Nothing OrElse processoList.Count = 0 Then
                MsgBox("Não existem dados para gerar o XML.", MsgBoxStyle.Exclamation)
                Return
            End If

            ' Records from the CSV are Enviado or Inconsistente and are left out here. Null
            ' entries are skipped so the status check cannot throw.
            Dim listaPendente = processoList.Where(Function(x) x IsNot Nothing AndAlso x.Status = EnumHelper.Status.Pendente).ToList()

            If listaPendente.Count = 0 Then
                MsgBox("Os dados já foram gerados!", MsgBoxStyle.Information)
                Return
            End If

            Dim primeiro = listaPendente.First()
            ' The header fields come from the first pending record, so all records must share its
            ' number and year. For example, records for process 10 and process 11 together stop
            ' the export with a message, and nothing is written.
            Dim houveMisturaDeProcessos = listaPendente.Any(Function(x) x.numeroProcessoSelecao <> primeiro.numeroProcessoSelecao OrElse x.anoProcessoSelecao <> primeiro.anoProcessoSelecao)

            If houveMisturaDeProcessos Then
                MsgBox("Existem registros de processos seletivos diferentes." & vbCrLf & "Gere um arquivo XML separado para cada processo.", MsgBoxStyle.Exclamation)
                Return
            End If

            ' The trimmed number is used in the XML element and, after cleaning, in the file name.
            Dim numeroProcessoSelecao = Convert.ToString(primeiro.numeroProcessoSelecao).Trim()

            If String.IsNullOrWhiteSpace(numeroProcessoSelecao) Then
                Throw New Exception("O número do processo seletivo não foi informado.")
            End If

            ' A year of zero or below counts as not informed.
            If Not (primeiro.anoProcessoSelecao > 0) Then
                Throw New Exception("O ano do processo seletivo não foi informado.")
            End If

            Dim anoPrazo As Integer = 0
            ' The period fields are converted to text and parsed back, so they work whether the
            ' property is numeric or textual. A value that cannot be parsed throws.
            If Not Integer.TryParse(Convert.ToString(primeiro.anoPrazoValidadeInic), anoPrazo) OrElse anoPrazo < 0 Then
                Throw New Exception("O ano do prazo de validade inicial é inválido.")
            End If

            Dim mesPrazo As Integer = 0
            ' The month must be 0 to 11 and the day 0 to 30. A month of 12 or a day of 31 throws,
            ' and the final catch shows the message.
            If Not Integer.TryParse(Convert.ToString(primeiro.mesPrazoValidadeInic), mesPrazo) OrElse mesPrazo < 0 OrElse mesPrazo > 11 Then
                Throw New Exception("O mês do prazo de validade inicial deve estar entre 0 e 11.")
            End If

            Dim diaPrazo As Integer = 0
            If Not Integer.TryParse(Convert.ToString(primeiro.diaPrazoValidadeInic), diaPrazo) OrElse diaPrazo < 0 OrElse diaPrazo > 30 Then
                Throw New Exception("O dia do prazo de validade inicial deve estar entre 0 e 30.")
            End If

            ' At least one part of the initial period must be non-zero. For example, 0/6/0 passes
            ' and 0/0/0 throws.
            If anoPrazo = 0 AndAlso mesPrazo = 0 AndAlso diaPrazo = 0 Then
                Throw New Exception("O prazo de validade inicial não foi informado.")
            End If

            Dim anoPrazoPrevistoPror As Integer = 0
            Dim mesPrazoPrevistoPror As Integer = 0
            Dim diaPrazoPrevistoPror As Integer = 0

            ' Parse failures are ignored here and leave the value at 0. The extension period is
            ' optional.
            Integer.TryParse(Convert.ToString(primeiro.anoPrazoPrevistoPror), anoPrazoPrevistoPror)
            Integer.TryParse(Convert.ToString(primeiro.mesPrazoPrevistoPror), mesPrazoPrevistoPror)
            Integer.TryParse(Convert.ToString(primeiro.diaPrazoPrevistoPror), diaPrazoPrevistoPror)

            ' The extension element is written only when at least one of its three parts is
            ' non-zero. The ranges are checked only in that case.
            Dim possuiPrazoPrevistoPror = (anoPrazoPrevistoPror <> 0 OrElse mesPrazoPrevistoPror <> 0 OrElse diaPrazoPrevistoPror <> 0)

            If possuiPrazoPrevistoPror Then
                If anoPrazoPrevistoPror < 0 Then
                    Throw New Exception("O ano do prazo previsto de prorrogação é inválido.")
                End If

                If mesPrazoPrevistoPror < 0 OrElse mesPrazoPrevistoPror > 11 Then
                    Throw New Exception("O mês do prazo previsto de prorrogação deve estar entre 0 e 11.")
                End If

                If diaPrazoPrevistoPror < 0 OrElse diaPrazoPrevistoPror > 30 Then
                    Throw New Exception("O dia do prazo previsto de prorrogação deve estar entre 0 e 30.")
                End If
            End If

            ' A null date or a null medium converts to an empty string, so each reads as absent
            ' rather than throwing.
            Dim dataPublicacaoEditalTexto = Convert.ToString(primeiro.dataPublicacaoEdital).Trim()
            Dim meioPublicacaoEditalTexto = Convert.ToString(primeiro.meioPublicacaoEdital).Trim()

            Dim possuiDataPublicacaoEdital = Not String.IsNullOrWhiteSpace(dataPublicacaoEditalTexto)
            Dim possuiMeioPublicacaoEdital = Not String.IsNullOrWhiteSpace(meioPublicacaoEditalTexto)

            ' The date and the medium must come as a pair. A date without a medium, or a medium
            ' without a date, throws. Neither is allowed to be missing alone.
            If (possuiDataPublicacaoEdital Xor possuiMeioPublicacaoEdital) Then
                Throw New Exception("Para informar o edital, preencha a data e o meio de publicação.")
            End If

            If possuiDataPublicacaoEdital Then
                Dim dataCheck As DateTime
                ' Parses the text with the current culture, the same culture Convert.ToString used
                ' to produce it.
                If Not DateTime.TryParse(dataPublicacaoEditalTexto, dataCheck) Then
                    Throw New Exception("A data de publicação do edital é inválida.")
                End If

                If meioPublicacaoEditalTexto.Length > 255 Then
                    Throw New Exception("O meio de publicação do edital deve possuir no máximo 255 caracteres.")
                End If
            End If

            Dim strMontaTXT As New StringBuilder
            Dim numeroProcessoSelecaoSanitizado = numeroProcessoSelecao

            ' Each character that Windows forbids in file names becomes a hyphen. For example, the
            ' number "12/2023" gives "12-2023" in the file name, while the XML keeps the original
            ' text.
            For Each invalidChar In Path.GetInvalidFileNameChars()
                numeroProcessoSelecaoSanitizado = numeroProcessoSelecaoSanitizado.Replace(invalidChar, "-"c)
            Next

            ' The name joins the cleaned number, the process year and today's date as dd-MM-yyyy.
            ' A second export of the same process on the same day overwrites the earlier file.
            Dim xmlFileName As String = "ProcessoSeletivoSimplificadoXML-" & numeroProcessoSelecaoSanitizado & "-" & primeiro.anoProcessoSelecao & "-" & Today.ToString("dd-MM-yyyy") & ".xml"
            ' The folder is built from CadSis.CaminhoB, the entity name and the CadSis year, with
            ' backslashes joined in directly.
            Dim xmlFolderPath As String = CadSis.CaminhoB & "\Audesp\" & CadSis.NomeEntidade & "\ProcessoSeletivoSimplificado\" & CadSis.Ano & "\"

            ' Called before the file is written, so the target folder is prepared before
            ' StreamWriter opens the path.
            CadSis.VerificaCaminho(xmlFolderPath)

            Dim xmlFilePath = Path.Combine(xmlFolderPath, xmlFileName)

            ' A Return inside this block leaves the method with no file written. An exception
            ' jumps to the final catch.
            With MdiPrincipal
                .lblTexto.Text = "Gerando XML de Processo Seletivo Simplificado..."
                .BarraCarregamento.EditValue = 0
                .BarraCarregamento.Properties.Maximum = listaPendente.Count

                ' The prolog declares ISO-8859-1, and the StreamWriter below uses the same
                ' encoding so that the declaration matches the bytes written.
                strMontaTXT.AppendLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")
                strMontaTXT.AppendLine("<pss:ProcessoSeletivoSimplificado")
                strMontaTXT.AppendLine("xmlns:pss=""http://www.tce.sp.gov.br/audesp/xml/processoseletivosimplificado""")
                strMontaTXT.AppendLine("xmlns:lcl=""http://www.tce.sp.gov.br/audesp/xml/listaclassificacao""")
                strMontaTXT.AppendLine("xmlns:pro=""http://www.tce.sp.gov.br/audesp/xml/prazoprorrogacao""")
                strMontaTXT.AppendLine("xmlns:gen=""http://www.tce.sp.gov.br/audesp/xml/generico""")
                strMontaTXT.AppendLine("xmlns:ap=""http://www.tce.sp.gov.br/audesp/xml/atospessoal""")
                strMontaTXT.AppendLine("xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""")
                ' The schema file name in schemaLocation uses CadSis.Ano, the same year used for
                ' the local XSD path checked after writing.
                strMontaTXT.AppendLine("xsi:schemaLocation=""http://www.tce.sp.gov.br/audesp/xml/processoseletivosimplificado ../processoselecao/AUDESP_PROCESSO_SELETIVO_SIMPLIFICADO_" & CadSis.Ano & "_A.XSD"">")
                strMontaTXT.AppendLine("    <pss:Descritor>")
                strMontaTXT.AppendLine("        <gen:AnoExercicio>" & CadSis.Ano & "</gen:AnoExercicio>")
                strMontaTXT.AppendLine("        <gen:TipoDocumento>Processo Seletivo Simplificado</gen:TipoDocumento>")
                strMontaTXT.AppendLine("        <gen:Entidade>" & CadSis.CodEntidade & "</gen:Entidade>")
                strMontaTXT.AppendLine("        <gen:Municipio>" & CadSis.CodMunicipio & "</gen:Municipio>")
                strMontaTXT.AppendLine("        <gen:DataCriacaoXML>" & Now.ToString("yyyy-MM-dd") & "</gen:DataCriacaoXML>")
                strMontaTXT.AppendLine("    </pss:Descritor>")
                strMontaTXT.AppendLine("    <pss:IdentificacaoProcessoSeletivoSimplificado>")
                ' Free text is escaped before it is placed in element content. Numeric values are
                ' written directly.
                strMontaTXT.AppendLine("        <ap:numeroProcessoSelecao>" & EscaparXML(numeroProcessoSelecao) & "</ap:numeroProcessoSelecao>")
                strMontaTXT.AppendLine("        <ap:anoProcessoSelecao>" & primeiro.anoProcessoSelecao & "</ap:anoProcessoSelecao>")
                strMontaTXT.AppendLine("    </pss:IdentificacaoProcessoSeletivoSimplificado>")
                strMontaTXT.AppendLine("    <pss:DadosProcessoSeletivoSimplificado>")
                'Prazo Validade Inicial
                strMontaTXT.AppendLine("        <pss:prazoValidadeInicial>")
                strMontaTXT.AppendLine("            <ap:anoPrazo>" & anoPrazo.ToString() & "</ap:anoPrazo>")
                strMontaTXT.AppendLine("            <ap:mesPrazo>" & mesPrazo.ToString() & "</ap:mesPrazo>")
                strMontaTXT.AppendLine("            <ap:diaPrazo>" & diaPrazo.ToString() & "</ap:diaPrazo>")
                strMontaTXT.AppendLine("        </pss:prazoValidadeInicial>")
                ' Prazo Provável de prorrogação
                If possuiPrazoPrevistoPror Then
                    ' Reuses the ap:anoPrazo, ap:mesPrazo and ap:diaPrazo element names inside a
                    ' separate parent element.
                    strMontaTXT.AppendLine("        <pss:prazoPrevistoProrrogacao>")
                    strMontaTXT.AppendLine("            <ap:anoPrazo>" & anoPrazoPrevistoPror.ToString() & "</ap:anoPrazo>")
                    strMontaTXT.AppendLine("            <ap:mesPrazo>" & mesPrazoPrevistoPror.ToString() & "</ap:mesPrazo>")
                    strMontaTXT.AppendLine("            <ap:diaPrazo>" & diaPrazoPrevistoPror.ToString() & "</ap:diaPrazo>")
                    strMontaTXT.AppendLine("        </pss:prazoPrevistoProrrogacao>")
                End If

                ' Writes the edital block only when a date value is present and the medium is not
                ' blank. The earlier checks have already rejected a date or a medium given alone.
                If primeiro.dataPublicacaoEdital.HasValue AndAlso IsDate(primeiro.dataPublicacaoEdital) AndAlso Not String.IsNullOrWhiteSpace(Convert.ToString(primeiro.meioPublicacaoEdital)) Then
                    strMontaTXT.AppendLine("        <pss:edital>")
                    strMontaTXT.AppendLine("            <pss:dataPublicacaoEdital>" & primeiro.dataPublicacaoEdital.Value.ToString("yyyy-MM-dd") & "</pss:dataPublicacaoEdital>")
                    strMontaTXT.AppendLine("            <pss:meioPublicacaoEdital>" & EscaparXML(Convert.ToString(primeiro.meioPublicacaoEdital)) & "</pss:meioPublicacaoEdital>")
                    strMontaTXT.AppendLine("        </pss:edital>")
                End If

                strMontaTXT.AppendLine("    </pss:DadosProcessoSeletivoSimplificado>")
                strMontaTXT.AppendLine("    <pss:ListaFuncoes>")

                ' Keeps one record for each distinct combination of planned entity, town, function
                ' code and vacancy count. The anonymous type's Key fields give value equality. For
                ' example, three hires in function 101 with 5 vacancies produce a single Funcao
                ' element.
                Dim funcoes = listaPendente _
                    .GroupBy(Function(x) New With {
                        Key x.CodigoEntidadePrevista,
                        Key x.CodigoMunicipioEntidadePrevista,
                        Key x.codigoFuncao,
                        Key x.numVagasCargoFuncao
                    }) _
                    .Select(Function(g) g.First()) _
                    .ToList()

                ' Stops with a message, not an exception, when any function code is blank. The
                ' file is not written.
                Dim funcaoSemCodigo = funcoes.FirstOrDefault(Function(x) String.IsNullOrWhiteSpace(Convert.ToString(x.codigoFuncao)))

                If funcaoSemCodigo IsNot Nothing Then
                    MsgBox("Existe uma função sem código informado.", MsgBoxStyle.Exclamation)
                    Return
                End If

                ' Groups again on the trimmed codes alone and looks for a group with more than one
                ' distinct vacancy count. For example, function 101 listed once with 5 and once
                ' with 7 throws, and the message names the function.
                Dim possuiVagasDiferentes = listaPendente _
                    .GroupBy(Function(x) New With {
                        Key .CodigoEntidade = Convert.ToString(x.CodigoEntidadePrevista).Trim(),
                        Key .CodigoMunicipio = Convert.ToString(x.CodigoMunicipioEntidadePrevista).Trim(),
                        Key .CodigoFuncao = Convert.ToString(x.codigoFuncao).Trim()
                    }) _
                    .FirstOrDefault(Function(g) g.Select(Function(x) x.numVagasCargoFuncao).Distinct().Count() > 1)

                If possuiVagasDiferentes IsNot Nothing Then
                    Throw New Exception("Existem quantidades de vagas diferentes para a mesma função." & vbCrLf & "Função: " & possuiVagasDiferentes.Key.CodigoFuncao)
                End If

                ' Each function is checked again before it is written. The first failure throws
                ' and abandons the partly built text.
                For Each funcao In funcoes
                    Dim entidadePrevista = Convert.ToString(funcao.CodigoEntidadePrevista).Trim()

                    If String.IsNullOrWhiteSpace(entidadePrevista) Then
                        Throw New Exception("O código da entidade prevista não foi informado.")
                    End If

                    Dim municipioPrevisto = Convert.ToString(funcao.CodigoMunicipioEntidadePrevista).Trim()

                    If String.IsNullOrWhiteSpace(municipioPrevisto) Then
                        Throw New Exception("O código do município da entidade prevista não foi informado.")
                    End If

                    ' Pads the town code to four digits, so "35" becomes "0035". A code longer
                    ' than four characters is not shortened, so "12345" fails the check that
                    ' follows.
                    municipioPrevisto = municipioPrevisto.PadLeft(4, "0"c)

                    If municipioPrevisto.Length > 4 Then
                        Throw New Exception("O código do município da entidade prevista é inválido." & vbCrLf & "Valor informado: " & municipioPrevisto)
                    End If

                    Dim funcaoCodigo = Convert.ToString(funcao.codigoFuncao).Trim()

                    If String.IsNullOrWhiteSpace(funcaoCodigo) Then
                        Throw New Exception("O código da função não foi informado.")
                    End If

                    Dim numVagasCargoFuncao As Integer
                    ' The count must parse as a non-negative integer. Zero is accepted.
                    If Not Integer.TryParse(Convert.ToString(funcao.numVagasCargoFuncao), numVagasCargoFuncao) OrElse numVagasCargoFuncao < 0 Then
                        Throw New Exception("O número de vagas da função é inválido." & vbCrLf & "Função: " & funcaoCodigo)
                    End If

                    strMontaTXT.AppendLine("        <pss:Funcao>")
                    strMontaTXT.AppendLine("            <pss:FuncaoEdital>")
                    strMontaTXT.AppendLine("                <ap:EntidadePrevista>")
                    strMontaTXT.AppendLine("                    <ap:CodigoEntidadePrevista>" & EscaparXML(entidadePrevista) & "</ap:CodigoEntidadePrevista>")
                    strMontaTXT.AppendLine("                    <ap:CodigoMunicipioEntidadePrevista>" & municipioPrevisto & "</ap:CodigoMunicipioEntidadePrevista>")
                    strMontaTXT.AppendLine("                </ap:EntidadePrevista>")
                    strMontaTXT.AppendLine("                <ap:codigoFuncao>" & EscaparXML(funcaoCodigo) & "</ap:codigoFuncao>")
                    strMontaTXT.AppendLine("            </pss:FuncaoEdital>")
                    strMontaTXT.AppendLine("            <pss:numVagasCargoFuncao>" & numVagasCargoFuncao.ToString() & "</pss:numVagasCargoFuncao>")
                    strMontaTXT.AppendLine("        </pss:Funcao>")

                    ' The bar moves once per distinct function, while its Maximum was set to the
                    ' number of pending records, so it may stop short of full.
                    .BarraCarregamento.EditValue += 1
                Next

                strMontaTXT.AppendLine("    </pss:ListaFuncoes>")
                strMontaTXT.AppendLine("</pss:ProcessoSeletivoSimplificado>")

                ' The False argument replaces any existing file. Characters that ISO-8859-1 cannot
                ' represent do not keep their original form.
                Using w As New StreamWriter(xmlFilePath, False, System.Text.Encoding.GetEncoding("ISO-8859-1"))
                    w.Write(strMontaTXT.ToString())
                End Using

                ' The XSD is looked for in a fixed folder under the current Windows user's
                ' profile, named by the CadSis year. If it is missing, the file stays on disk but
                ' is reported as not validated.
                If File.Exists("C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\processoselecao\AUDESP_PROCESSO_SELETIVO_SIMPLIFICADO_" & CadSis.Ano & "_A.XSD") Then

                    Dim validacao_erro As String = CadSis.ValidaXML(xmlFilePath, "C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\processoselecao\AUDESP_PROCESSO_SELETIVO_SIMPLIFICADO_" & CadSis.Ano & "_A.XSD")

                    ' ValidaXML is treated as returning an empty string when the file is valid.
                    ' Any other text is shown as the error.
                    If validacao_erro <> "" Then
                        MsgBox(validacao_erro, MsgBoxStyle.Exclamation)
                        .lblTexto.Text = "Arquivo XML gerado com erros!"
                    Else
                        MsgBox("Arquivo XML gerado com sucesso!", MsgBoxStyle.Information)
                        .lblTexto.Text = "Arquivo XML gerado com sucesso!"
                    End If
                Else
                    MsgBox("Não foi possível validar o arquivo XML." & vbCrLf & vbCrLf & "O arquivo foi gerado, mas pode possuir erros em sua estrutura." & vbCrLf & vbCrLf & "Verifique o campo 'Caminho XSD Coletor' na tela de Parâmetros AUDESP.", MsgBoxStyle.Exclamation)
                    .lblTexto.Text = "Arquivo XML gerado, mas não validado!"
                End If

                ' Opens the output folder in Explorer in all three outcomes: valid, invalid or not
                ' validated.
                Shell("explorer.exe """ & xmlFolderPath & """", AppWinStyle.MaximizedFocus)

            End With

        Catch ex As Exception
            ' Collects the messages thrown by the rule checks above, along with I/O errors, and
            ' shows them to the user. Nothing is returned to the caller.
            MsgBox("Erro ao gerar XML:" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Escapes the five XML special characters in text that goes into element content. It is
    ''' applied to the process number, the edital medium, the planned entity code and the function
    ''' code.
    ''' </summary>
    Private Shared Function EscaparXML(valor As String) As String
        If String.IsNullOrEmpty(valor) Then Return String.Empty
        ' The ampersand must be replaced first. If it were replaced later, the entities made by
        ' the other replacements would be escaped a second time, so "<" would become "&amp;lt;"
        ' instead of "&lt;". Null or empty input returns an empty string. Example: "A&B" becomes
        ' "A&amp;B".
        Return valor.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&apos;")
    End Function

End Class
