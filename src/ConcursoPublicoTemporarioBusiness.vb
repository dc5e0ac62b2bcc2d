' Builds lists of temporary public-contest records, shows them on the main form's grid and turns
' the pending ones into one XML file that is checked against a schema. Records come either from a
' semicolon-separated file picked in the main form's open dialog, where each line is marked sent
' or inconsistent, or from a database query filtered by the company, firm, year and month held in
' CadSis, where every row is marked pending. ArrumaGrid binds such a list to the grid, and
' ConcursoPublicoTemporarioXML exports the rows of the single contest that has pending rows. The
' reading methods and the export drive the main form's progress bar, and CadSis supplies the
' period, entity and path settings throughout.
Imports System.Text
Imports Dapper

''' <summary>
''' Instance methods LerBase and Insert go through banco, while the grid and XML routines are Shared
''' and work only on the list passed in, the main form and CadSis. The two private helpers at the
''' end normalise CPF text and escape XML text for the export.
''' </summary>
Public Class ConcursoPublicoTemporarioBusiness
    Inherits Connection

    ''' <summary>
    ''' Returns one record per accepted data line of the chosen file, so the count can be below the
    ''' number of physical lines because title and header lines are dropped. A failure outside the
    ''' per-line handler, such as the file being missing or locked, shows a message and returns
    ''' Nothing instead of a partial list, so callers must test for Nothing before binding the
    ''' result.
    ''' </summary>
    Public Function LerCSV() As List(Of ConcursoPublicoTemporario)
        Try
            Dim concursoCSVList As New List(Of ConcursoPublicoTemporario)

            ' The path is read from the main form's open dialog, so a file must already have been
            ' chosen there before this runs. FileInfo only turns that name into the full path
            ' handed to the parser.
            Dim arquivoCSV As New IO.FileInfo(MdiPrincipal.OpenFileDialog1.FileName)
            ' Encoding.Default is the system ANSI code page on .NET Framework, so accented text
            ' such as the "Município" header compares correctly only when the file was saved in
            ' that code page.
            Dim arquivo As New Microsoft.VisualBasic.FileIO.TextFieldParser(arquivoCSV.FullName, System.Text.Encoding.Default)
            ' Fields are split on semicolons, but a field wrapped in double quotes keeps any
            ' semicolon inside it. For example "A;B";C yields two fields, A;B and C.
            arquivo.TextFieldType = FileIO.FieldType.Delimited
            arquivo.Delimiters = New String() {";"}
            arquivo.HasFieldsEnclosedInQuotes = True
            Dim linha() As String
            Dim concursoCSV As ConcursoPublicoTemporario
            ' Holds 0 when the sixth field of the line is empty and 1 otherwise. It is set again
            ' for every accepted line before it is tested, so no value carries over from the
            ' previous line.
            Dim enviado As Integer
            While Not arquivo.EndOfData
                ' A failure on one line, such as a malformed record or a line with too few fields
                ' for linha(5), drops that line. Reading then continues with the next line.
                Try
                    linha = arquivo.ReadFields()

                    ' Drops the title line, the column-header line that starts with "Município"
                    ' and any line whose first field is empty. Dropped lines still advance the
                    ' progress bar further down, because that step sits outside this If.
                    If linha(0) <> "Concurso Público Temporário" And linha(0) <> "Município" And linha(0) <> "" Then
                        concursoCSV = New ConcursoPublicoTemporario()
                        With concursoCSV
                            .Municipio = linha(0)
                            .EntidadeDescricao = linha(1)
                            ' The sixth field alone decides the status. Any non-empty text there
                            ' marks the line as sent, and the content itself is never examined.
                            If linha(5) = "" Then
                                enviado = 0
                            Else
                                enviado = 1
                            End If
                        End With

                        Application.DoEvents()
                        ' Inconsistent lines get the cancel icon and sent lines get the ok icon.
                        ' StatusDescricao holds the name of the matching enum member as text, so
                        ' the grid and any later report show the same word as the Status value.
                        If enviado = 0 Then
                            concursoCSV.Status = Status.Inconsistente
                            concursoCSV.StatusDescricao = EnumHelper.Status.Inconsistente.ToString
                            concursoCSV.Image = My.Resources.cancel_blue
                            ' Both branches add one, so CadSis.Total counts inconsistent lines
                            ' read. It is never reset in this method, so reading a second file
                            ' adds to the count left by the first.
                            If CadSis.Total = 0 Then
                                CadSis.Total = 1
                            Else
                                CadSis.Total = CadSis.Total + 1
                            End If
                        ElseIf enviado = 1 Then
                            concursoCSV.Status = Status.Enviado
                            concursoCSV.StatusDescricao = EnumHelper.Status.Enviado.ToString
                            concursoCSV.Image = My.Resources.ok
                        End If


                        ' The record is added before the variable points to a new instance, so the
                        ' object already in the list is not touched by anything that follows.
                        concursoCSVList.Add(concursoCSV)
                        concursoCSV = New ConcursoPublicoTemporario
                    End If
                Catch ex As Exception
                End Try
                ' Runs once for every record the parser returns, skipped header lines included, so
                ' the bar counts records read rather than items returned. The bar's maximum is not
                ' set in this method.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            End While
            arquivo.Close()
            Application.DoEvents()
            ' The loading indicator is hidden only after the whole file has been read and closed.
            MdiPrincipal.pbLoading.Visible = False

            Return concursoCSVList

        Catch ex As Exception
            ' The user sees a fixed message and the caller gets Nothing. The exception text itself
            ' is not shown.
            MsgBox("Erro ao Ler CSV de Concurso Público Temporário. Favor informar a Acme Tecnologia!", MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends one pending record per query row to the list passed in and returns that same list,
    ''' so the caller's list grows in place. If a row fails part way, the rows appended before it
    ''' stay in the caller's list even though Nothing is returned. The sql argument is pasted as
    ''' text after the last WHERE condition, so it must be empty or start with a connector such as
    ''' AND.
    ''' </summary>
    Public Function LerBase(concursoPublicoTemporarioList As List(Of ConcursoPublicoTemporario), sql As String) As List(Of ConcursoPublicoTemporario)
        Try
            ' Selects AFPAI07 rows with ATIVID = 0 for the CadSis company, firm, year and month,
            ' whose admission year equals CadSis.Ano and whose contest TIPO is the
            ' temporary-contest text, excluding workers with PensaoJudicial 'S'. YEAR, MONTH and
            ' DAY split C.DATA, C.Validade and C.ProrrogadoData into parts. The responsible CPF
            ' comes from the ResponsavelInformacoesEletronica row with the highest Codigo, so
            ' every row gets the same one. Because of the TIPO filter, the CASE always yields 2
            ' here. Dapper fills each property whose name matches a column alias.
            Dim concursoPublicoTemporarioBaseList = banco.Query(Of ConcursoPublicoTemporario)(
                String.Format("SELECT DISTINCT A9.CHAPA AS Codigo, A9.NOME AS NomeClassificado, A9.DTNASC AS DataNascimento, A9.PIS, " &
                "A9.CPF AS CpfClassificado, A9.RG, A6.CodigoTCE, A7.CGFUNCAO AS CodigoCargo, A7.FUNCDESCR AS FuncaoDescricao, " &
                "A7.FuncaoComissao, A7.DescricaoFComissao AS FuncaoComissaoDescricao, T.DataPrazoDeterminado AS DataTermino, " &
                "T.IdConcurso, C.ID, C.TIPO, CASE C.TIPO WHEN 'Concurso Público Efetivo' THEN 1 WHEN 'Concurso Público Temporário' THEN 2 " &
                "WHEN 'Processo Seletivo Simplificado' THEN 3 ELSE NULL END AS TipoProcessoSeletivo, C.ANO AS AnoProcessoSelecao, " &
                "C.NUMERO AS NumeroProcessoSelecao, C.DESCRICAO AS DescricaoConcurso, C.DATA, C.VagasEspeciaisAfro, C.VagasEspeciaisDef, " &
                "C.CodigoFatorArredondamento, YEAR (C.DATA) AS AnoPrazoValidadeInic, MONTH (C.DATA) AS MesPrazoValidadeInic, " &
                "DAY (C.DATA) AS DiaPrazoValidadeInic, YEAR (C.Validade) AS AnoPrazoPrevistoPror, MONTH (C.Validade) AS MesPrazoPrevistoPror, " &
                "DAY (C.Validade) AS DiaPrazoPrevistoPror, C.DataPublicacaoEdital, C.MeioPublicacaoEdital, C.PermiteAtribPontoTitulo, " &
                "A6.VAGAS AS NumVagasCargoFuncao, C.DataPublicacaoListaClassificacao, C.DataAtoHomologacaoConcurso, C.DataValidadeInicial, " &
                "C.DataPublicacaoHomologacao, ( SELECT TOP 1 CPF FROM ResponsavelInformacoesEletronica ORDER BY Codigo DESC ) AS CpfResponsavelHomologacao, " &
                "C.CodigoResponsavelHomologacao, ( SELECT AN.CGFUNCAO AS CodigoCargo FROM AFPAI07 AN WHERE AN.CODEMP = A7.CodEmp " &
                "AND AN.CODFIRMA = A7.CodFirma AND AN.ANO = A7.ANO AND AN.MES = A7.MES AND AN.CHAPA = C.CodigoResponsavelHomologacao ) " &
                "AS CodigoCargoResponsavelHomologacao, T.ClassificacaoConcurso AS OrdemClassificacao, " &
                "YEAR (C.ProrrogadoData) AS AnodtPrazoProrrogValidade, MONTH (C.ProrrogadoData) AS MesdtPrazoProrrogValidade, " &
                "DAY (C.ProrrogadoData) AS DiadtPrazoProrrogValidade, C.ProrrogadoData AS DtPublicProrrogConcurso FROM AFPAI09 A9 " &
                "INNER JOIN AFPAI07 A7 ON A9.CODEMP = A7.CODEMP AND A9.CODFIRMA = A7.CODFIRMA AND A9.CHAPA = A7.chapa " &
                "LEFT JOIN TrabalhadorAdmissao T ON T.CODEMP = A7.CODEMP AND T.CODFIRMA = A7.CODFIRMA AND T.CHAPA = A7.CHAPA " &
                "INNER JOIN Concurso C ON T.CODEMP = C.CODEMP AND T.CODFIRMA = C.CODFIRMA AND T.IdConcurso = C.ID " &
                "LEFT JOIN AFPAI06 A6 ON A7.CODEMP = A6.CODEMP AND A7.CODFIRMA = A6.CODFIRMA AND A7.ANO = A6.ANO AND A7.MES = A6.MES AND A7.CGFUNCAO = A6.CODFUN " &
                "LEFT JOIN HistoricoVagas HV ON HV.Codfun = A6.CODFUN AND HV.CodEmp = A6.Codemp AND HV.CodFirma = A6.CODFIRMA AND HV.TipoAlteracao = 1 " &
                "WHERE A7.CODEMP = {0} AND A7.CODFIRMA = {1} AND A7.ANO = {2} AND A7.MES = {3} AND A7.ATIVID = 0 " &
                "AND ( A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL ) AND A6.ExercicioAtividade = 3 " &
                "AND YEAR (A7.DTAADMISSAO) = {4} AND C.TIPO = 'Concurso Público Temporário' {5}", CadSis.CodEmp, CadSis.CodFirma, CadSis.Ano, CadSis.Mes, CadSis.Ano, sql)
            ).ToList()
            ' The bar is reset to this query's row count, so progress reflects database rows only
            ' and not items the list already held from earlier calls.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = concursoPublicoTemporarioBaseList.Count
            For Each concursoPublicoTemp In concursoPublicoTemporarioBaseList

                ' A new record is filled field by field, so any column the query returns but this
                ' block does not copy stays at its default in the result. Municipality, entity and
                ' entity name come from CadSis rather than from the query.
                Dim concursoPublicoTemporario2 As New ConcursoPublicoTemporario()
                concursoPublicoTemporario2.Image = My.Resources.warning
                concursoPublicoTemporario2.Municipio = CadSis.CodMunicipio
                concursoPublicoTemporario2.Entidade = CadSis.CodEntidade
                concursoPublicoTemporario2.EntidadeDescricao = CadSis.NomeEntidade
                concursoPublicoTemporario2.Id = concursoPublicoTemp.Id
                concursoPublicoTemporario2.NumeroProcessoSelecao = concursoPublicoTemp.NumeroProcessoSelecao
                concursoPublicoTemporario2.AnoProcessoSelecao = concursoPublicoTemp.AnoProcessoSelecao
                concursoPublicoTemporario2.VagasEspeciaisAfro = concursoPublicoTemp.VagasEspeciaisAfro
                concursoPublicoTemporario2.VagasEspeciaisDef = concursoPublicoTemp.VagasEspeciaisDef
                concursoPublicoTemporario2.CodigoFatorArredondamento = concursoPublicoTemp.CodigoFatorArredondamento

                concursoPublicoTemporario2.AnoPrazoValidadeInic = concursoPublicoTemp.AnoPrazoValidadeInic
                concursoPublicoTemporario2.MesPrazoValidadeInic = concursoPublicoTemp.MesPrazoValidadeInic
                concursoPublicoTemporario2.DiaPrazoValidadeInic = concursoPublicoTemp.DiaPrazoValidadeInic
                ' AnoPrazo, MesPrazo and DiaPrazo repeat the ValidadeInic parts taken from C.DATA.
                ' The XML export reads only these three copies when it writes the initial validity
                ' period.
                concursoPublicoTemporario2.AnoPrazo = concursoPublicoTemp.AnoPrazoValidadeInic
                concursoPublicoTemporario2.MesPrazo = concursoPublicoTemp.MesPrazoValidadeInic
                concursoPublicoTemporario2.DiaPrazo = concursoPublicoTemp.DiaPrazoValidadeInic

                concursoPublicoTemporario2.AnoPrazoPrevistoPror = concursoPublicoTemp.AnoPrazoPrevistoPror
                concursoPublicoTemporario2.MesPrazoPrevistoPror = concursoPublicoTemp.MesPrazoPrevistoPror
                concursoPublicoTemporario2.DiaPrazoPrevistoPror = concursoPublicoTemp.DiaPrazoPrevistoPror

                ' Converting to the short date string and back drops the time part:
                ' 10/05/2023 14:30 becomes 10/05/2023 00:00. The extension date is empty when the
                ' contest was not extended.
                concursoPublicoTemporario2.DataPublicacaoEdital = CDate(concursoPublicoTemp.DataPublicacaoEdital.Value.ToShortDateString)
                concursoPublicoTemporario2.MeioPublicacaoEdital = concursoPublicoTemp.MeioPublicacaoEdital
                concursoPublicoTemporario2.PermiteAtribPontoTitulo = concursoPublicoTemp.PermiteAtribPontoTitulo
                concursoPublicoTemporario2.CodigoCargo = concursoPublicoTemp.CodigoCargo
                concursoPublicoTemporario2.NumVagasCargoFuncao = concursoPublicoTemp.NumVagasCargoFuncao
                ' Like the edital date above and the two homologation dates below, this date is
                ' read through .Value with no HasValue test. A null here sends the whole call to
                ' the catch, which returns Nothing.
                concursoPublicoTemporario2.DataPublicacaoListaClassificacao = CDate(concursoPublicoTemp.DataPublicacaoListaClassificacao.Value.ToShortDateString)

                concursoPublicoTemporario2.DataAtoHomologacaoConcurso = CDate(concursoPublicoTemp.DataAtoHomologacaoConcurso.Value.ToShortDateString)
                concursoPublicoTemporario2.DataValidadeInicial = CDate(concursoPublicoTemp.DataValidadeInicial.Value.ToShortDateString)
                concursoPublicoTemporario2.DataPublicacaoHomologacao = CDate(concursoPublicoTemp.DataPublicacaoHomologacao.Value.ToShortDateString)

                concursoPublicoTemporario2.CpfResponsavelHomologacao = concursoPublicoTemp.CpfResponsavelHomologacao
                concursoPublicoTemporario2.CodigoCargoResponsavelHomologacao = concursoPublicoTemp.CodigoCargoResponsavelHomologacao

                concursoPublicoTemporario2.CpfClassificado = concursoPublicoTemp.CpfClassificado
                concursoPublicoTemporario2.NomeClassificado = concursoPublicoTemp.NomeClassificado
                concursoPublicoTemporario2.OrdemClassificacao = concursoPublicoTemp.OrdemClassificacao

                concursoPublicoTemporario2.AnodtPrazoProrrogValidade = concursoPublicoTemp.AnodtPrazoProrrogValidade
                concursoPublicoTemporario2.MesdtPrazoProrrogValidade = concursoPublicoTemp.MesdtPrazoProrrogValidade
                concursoPublicoTemporario2.DiadtPrazoProrrogValidade = concursoPublicoTemp.DiadtPrazoProrrogValidade

                ' Only the extension publication date is guarded. When it is null the property
                ' keeps its default, and the XML export then finds no parseable date and writes no
                ' extension block.
                If concursoPublicoTemp.DtPublicProrrogConcurso.HasValue Then
                    concursoPublicoTemporario2.DtPublicProrrogConcurso = CDate(concursoPublicoTemp.DtPublicProrrogConcurso.Value.ToShortDateString)
                End If

                ' Every database row starts as Pendente with the warning icon. The XML export
                ' picks its contest only from Pendente rows, so this status is what makes these
                ' rows eligible.
                concursoPublicoTemporario2.Image = My.Resources.warning
                concursoPublicoTemporario2.Status = Status.Pendente
                concursoPublicoTemporario2.StatusDescricao = EnumHelper.Status.Pendente.ToString

                concursoPublicoTemporarioList.Add(concursoPublicoTemporario2)

                concursoPublicoTemporario2 = New ConcursoPublicoTemporario()

                ' DoEvents lets the form repaint the bar between rows. It also lets the form
                ' handle clicks while the loop is still running.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next


            Return concursoPublicoTemporarioList

        Catch ex As Exception
            ' Query errors and conversion errors both end here with the same fixed message. The
            ' exception text is not shown.
            MsgBox("Erro ao Verificar registros de Concurso Público Temporário. Favor informar a Acme Tecnologia!", MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Binds the grid to a copy of the list sorted by Status in ascending order of the
    ''' enumeration's values. Because ToList makes a new list, later changes to the caller's list do
    ''' not appear until this runs again. Each column is then looked up by property name, so every
    ''' name used below must be a property of ConcursoPublicoTemporario for its column to exist.
    ''' </summary>
    Public Shared Sub ArrumaGrid(ConcursoPublicoTemporarioList As List(Of ConcursoPublicoTemporario))
        ' Removing the columns and the data source first lets the grid create its columns again
        ' from the new list's properties, instead of keeping column settings from whatever was
        ' bound before.
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()
        MdiPrincipal.CSVGridControl.DataSource = ConcursoPublicoTemporarioList.OrderBy(Function(x) x.Status).ToList


        ' The icon column is pinned at 25 pixels, with editing, grouping, sorting, moving, hiding,
        ' resizing, incremental search and filtering all switched off, so it stays a fixed status
        ' marker at the left.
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

        ' Every column set up below is read-only and cannot be dragged. Columns given an empty
        ' caption are also hidden, so among the configured columns only the icon and the captioned
        ' ones, each 150 pixels wide, stay on screen.
        MdiPrincipal.CSVGridView.Columns("Id").Caption = ""
        MdiPrincipal.CSVGridView.Columns("Id").Width = 100
        MdiPrincipal.CSVGridView.Columns("Id").Visible = False
        MdiPrincipal.CSVGridView.Columns("Id").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Id").OptionsColumn.AllowMove = False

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

        MdiPrincipal.CSVGridView.Columns("NomeClassificado").Caption = ""
        MdiPrincipal.CSVGridView.Columns("NomeClassificado").Width = 100
        MdiPrincipal.CSVGridView.Columns("NomeClassificado").Visible = False
        MdiPrincipal.CSVGridView.Columns("NomeClassificado").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NomeClassificado").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").Width = 100
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").Visible = False
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CpfResponsavelAdmissao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelAdmissao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelAdmissao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelAdmissao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelAdmissao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CpfResponsavelHomologacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelHomologacao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelHomologacao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelHomologacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelHomologacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CpfClassificado").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CpfClassificado").Width = 100
        MdiPrincipal.CSVGridView.Columns("CpfClassificado").Visible = False
        MdiPrincipal.CSVGridView.Columns("CpfClassificado").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CpfClassificado").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("NumeroProcesso").Caption = ""
        MdiPrincipal.CSVGridView.Columns("NumeroProcesso").Width = 100
        MdiPrincipal.CSVGridView.Columns("NumeroProcesso").Visible = False
        MdiPrincipal.CSVGridView.Columns("NumeroProcesso").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NumeroProcesso").OptionsColumn.AllowMove = False

        ' The visible columns show the process number and year, the special vacancies, the
        ' rounding factor, the edital date and medium, the points flag and the vacancy count.
        ' These are the same contest and function fields the XML export writes.
        MdiPrincipal.CSVGridView.Columns("NumeroProcessoSelecao").Caption = "Número Processo"
        MdiPrincipal.CSVGridView.Columns("NumeroProcessoSelecao").Width = 150
        MdiPrincipal.CSVGridView.Columns("NumeroProcessoSelecao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NumeroProcessoSelecao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("AnoProcessoSelecao").Caption = "Ano Processo"
        MdiPrincipal.CSVGridView.Columns("AnoProcessoSelecao").Width = 150
        MdiPrincipal.CSVGridView.Columns("AnoProcessoSelecao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("AnoProcessoSelecao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisAfro").Caption = "Vagas Especiais Afro"
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisAfro").Width = 150
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisAfro").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisAfro").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisDef").Caption = "Vagas Especiais Def"
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisDef").Width = 150
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisDef").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisDef").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("PIS").Caption = ""
        MdiPrincipal.CSVGridView.Columns("PIS").Width = 100
        MdiPrincipal.CSVGridView.Columns("PIS").Visible = False
        MdiPrincipal.CSVGridView.Columns("PIS").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("PIS").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoFatorArredondamento").Caption = "Fator Arredondamento"
        MdiPrincipal.CSVGridView.Columns("CodigoFatorArredondamento").Width = 150
        MdiPrincipal.CSVGridView.Columns("CodigoFatorArredondamento").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoFatorArredondamento").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("AnoPrazoValidadeInic").Caption = ""
        MdiPrincipal.CSVGridView.Columns("AnoPrazoValidadeInic").Width = 100
        MdiPrincipal.CSVGridView.Columns("AnoPrazoValidadeInic").Visible = False
        MdiPrincipal.CSVGridView.Columns("AnoPrazoValidadeInic").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("AnoPrazoValidadeInic").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("MesPrazoValidadeInic").Caption = ""
        MdiPrincipal.CSVGridView.Columns("MesPrazoValidadeInic").Width = 100
        MdiPrincipal.CSVGridView.Columns("MesPrazoValidadeInic").Visible = False
        MdiPrincipal.CSVGridView.Columns("MesPrazoValidadeInic").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("MesPrazoValidadeInic").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DiaPrazoValidadeInic").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DiaPrazoValidadeInic").Width = 100
        MdiPrincipal.CSVGridView.Columns("DiaPrazoValidadeInic").Visible = False
        MdiPrincipal.CSVGridView.Columns("DiaPrazoValidadeInic").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DiaPrazoValidadeInic").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("AnoPrazoPrevistoPror").Caption = ""
        MdiPrincipal.CSVGridView.Columns("AnoPrazoPrevistoPror").Width = 100
        MdiPrincipal.CSVGridView.Columns("AnoPrazoPrevistoPror").Visible = False
        MdiPrincipal.CSVGridView.Columns("AnoPrazoPrevistoPror").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("AnoPrazoPrevistoPror").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("MesPrazoPrevistoPror").Caption = ""
        MdiPrincipal.CSVGridView.Columns("MesPrazoPrevistoPror").Width = 100
        MdiPrincipal.CSVGridView.Columns("MesPrazoPrevistoPror").Visible = False
        MdiPrincipal.CSVGridView.Columns("MesPrazoPrevistoPror").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("MesPrazoPrevistoPror").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DiaPrazoPrevistoPror").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DiaPrazoPrevistoPror").Width = 100
        MdiPrincipal.CSVGridView.Columns("DiaPrazoPrevistoPror").Visible = False
        MdiPrincipal.CSVGridView.Columns("DiaPrazoPrevistoPror").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DiaPrazoPrevistoPror").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("AnoProcesso").Caption = ""
        MdiPrincipal.CSVGridView.Columns("AnoProcesso").Width = 100
        MdiPrincipal.CSVGridView.Columns("AnoProcesso").Visible = False
        MdiPrincipal.CSVGridView.Columns("AnoProcesso").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("AnoProcesso").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("AnoPrazo").Caption = ""
        MdiPrincipal.CSVGridView.Columns("AnoPrazo").Width = 100
        MdiPrincipal.CSVGridView.Columns("AnoPrazo").Visible = False
        MdiPrincipal.CSVGridView.Columns("AnoPrazo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("AnoPrazo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("MesPrazo").Caption = ""
        MdiPrincipal.CSVGridView.Columns("MesPrazo").Width = 100
        MdiPrincipal.CSVGridView.Columns("MesPrazo").Visible = False
        MdiPrincipal.CSVGridView.Columns("MesPrazo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("MesPrazo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DiaPrazo").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DiaPrazo").Width = 100
        MdiPrincipal.CSVGridView.Columns("DiaPrazo").Visible = False
        MdiPrincipal.CSVGridView.Columns("DiaPrazo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DiaPrazo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataPublicacaoEdital").Caption = "Data Publicação "
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoEdital").Width = 150
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoEdital").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoEdital").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("MeioPublicacaoEdital").Caption = "Meio Publicação"
        MdiPrincipal.CSVGridView.Columns("MeioPublicacaoEdital").Width = 150
        MdiPrincipal.CSVGridView.Columns("MeioPublicacaoEdital").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("MeioPublicacaoEdital").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataAdmissao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DataAdmissao").Width = 100
        MdiPrincipal.CSVGridView.Columns("DataAdmissao").Visible = False
        MdiPrincipal.CSVGridView.Columns("DataAdmissao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataAdmissao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("PermiteAtribPontoTitulo").Caption = "Permite Atrib Ponto"
        MdiPrincipal.CSVGridView.Columns("PermiteAtribPontoTitulo").Width = 150
        MdiPrincipal.CSVGridView.Columns("PermiteAtribPontoTitulo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("PermiteAtribPontoTitulo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("NumVagasCargoFuncao").Caption = "Num Vagas Cargo/Função"
        MdiPrincipal.CSVGridView.Columns("NumVagasCargoFuncao").Width = 150
        MdiPrincipal.CSVGridView.Columns("NumVagasCargoFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NumVagasCargoFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataPublicacaoListaClassificacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoListaClassificacao").Width = 100
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoListaClassificacao").Visible = False
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoListaClassificacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoListaClassificacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataAtoHomologacaoConcurso").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DataAtoHomologacaoConcurso").Width = 100
        MdiPrincipal.CSVGridView.Columns("DataAtoHomologacaoConcurso").Visible = False
        MdiPrincipal.CSVGridView.Columns("DataAtoHomologacaoConcurso").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataAtoHomologacaoConcurso").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataValidadeInicial").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DataValidadeInicial").Width = 100
        MdiPrincipal.CSVGridView.Columns("DataValidadeInicial").Visible = False
        MdiPrincipal.CSVGridView.Columns("DataValidadeInicial").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataValidadeInicial").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataPublicacaoHomologacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoHomologacao").Width = 100
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoHomologacao").Visible = False
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoHomologacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoHomologacao").OptionsColumn.AllowMove = False


        MdiPrincipal.CSVGridView.Columns("CodigoCargo").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoCargoResponsavelHomologacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoCargoResponsavelHomologacao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoCargoResponsavelHomologacao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoCargoResponsavelHomologacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoCargoResponsavelHomologacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoMunicipio").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipio").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipio").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipio").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipio").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("OrdemClassificacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("OrdemClassificacao").Width = 100
        MdiPrincipal.CSVGridView.Columns("OrdemClassificacao").Visible = False
        MdiPrincipal.CSVGridView.Columns("OrdemClassificacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("OrdemClassificacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoEntidade").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoEntidade").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoEntidade").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidade").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("AnodtPrazoProrrogValidade").Caption = ""
        MdiPrincipal.CSVGridView.Columns("AnodtPrazoProrrogValidade").Width = 100
        MdiPrincipal.CSVGridView.Columns("AnodtPrazoProrrogValidade").Visible = False
        MdiPrincipal.CSVGridView.Columns("AnodtPrazoProrrogValidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("AnodtPrazoProrrogValidade").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("MesdtPrazoProrrogValidade").Caption = ""
        MdiPrincipal.CSVGridView.Columns("MesdtPrazoProrrogValidade").Width = 100
        MdiPrincipal.CSVGridView.Columns("MesdtPrazoProrrogValidade").Visible = False
        MdiPrincipal.CSVGridView.Columns("MesdtPrazoProrrogValidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("MesdtPrazoProrrogValidade").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DiadtPrazoProrrogValidade").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DiadtPrazoProrrogValidade").Width = 100
        MdiPrincipal.CSVGridView.Columns("DiadtPrazoProrrogValidade").Visible = False
        MdiPrincipal.CSVGridView.Columns("DiadtPrazoProrrogValidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DiadtPrazoProrrogValidade").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DtPublicProrrogConcurso").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DtPublicProrrogConcurso").Width = 100
        MdiPrincipal.CSVGridView.Columns("DtPublicProrrogConcurso").Visible = False
        MdiPrincipal.CSVGridView.Columns("DtPublicProrrogConcurso").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DtPublicProrrogConcurso").OptionsColumn.AllowMove = False

        ' Status sets the sort order applied when the list is bound, but its column is hidden. The
        ' icon column shows the status instead.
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
    ''' Recreates the shared CadSis.dtInconsistentes table with five columns and CadSis.dtErro with
    ''' three, which discards any rows left from an earlier run. A column added by name alone has
    ''' type String. Returns True once both tables exist, and False after showing a message if
    ''' creating them fails.
    ''' </summary>
    Public Function VerificaErro(concursoPublicoTemporarioList As List(Of ConcursoPublicoTemporario)) As Boolean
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
            MsgBox("Erro ao Verificar registros de Concurso Público Temporário. Favor informar a Acme Tecnologia!", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one row to AtosNormativo and reports the outcome only through the Boolean. Any
    ''' exception, such as a parameter name the record does not supply or a database error, is
    ''' swallowed without a message and gives False, so the caller must act on the result.
    ''' </summary>
    Public Function Insert(concurso As ConcursoPublicoTemporario) As Boolean
        Try
            Dim strTempSQL = ""
            ' The local is named Now, which hides the Now function inside this method, so the
            ' right-hand side has to be qualified with DateAndTime. The timestamp is sent as text
            ' in yyyy/MM/dd HH:mm:ss form rather than as a date value.
            Dim Now As String = DateAndTime.Now.ToString("yyyy/MM/dd HH:mm:ss")
            ' DynamicParameters built from the record exposes its public properties as parameters,
            ' so @Numero, @Ano, @TipoNorma, @DataPublicacao and @DataVigencia are matched by name
            ' to the record. The five values with the Insert suffix come from CadSis, the machine
            ' name and the clock.
            Dim parametros As New DynamicParameters(concurso)
            parametros.Add("CodEmpInsert", CadSis.CodEmp)
            parametros.Add("CodFirmaInsert", CadSis.CodFirma)
            parametros.Add("UsuarioInsert", CadSis.USUARIO)
            parametros.Add("MaquinaInsert", Environment.MachineName)
            parametros.Add("DataHoraInsert", Now)
            banco.Execute("INSERT INTO AtosNormativo (CODEMP,CODFIRMA,Numero,Ano,Tipo,Descricao,DataPublicacao,DataVigencia,Usuario,Maquina,DataHora)" & _
                          " VALUES(@CodEmpInsert,@CodFirmaInsert,@Numero,@Ano,@TipoNorma,'" & strTempSQL & "',@DataPublicacao,@DataVigencia," & _
                          "@UsuarioInsert, @MaquinaInsert, @DataHoraInsert)",
                              parametros)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Exports exactly one contest per call. Every rule is checked with a Throw before the file is
    ''' written, and the catch at the end shows the thrown message, so a rejected contest leaves no
    ''' new file. The text is built in a StringBuilder in final element order. It is then written,
    ''' checked against the year's XSD when that file is present, and its folder is opened.
    ''' </summary>
    Public Shared Sub ConcursoPublicoTemporarioXML(concursoPublicoTemporarioList As List(Of ConcursoPublicoTemporario))
        Try
            ' A null or empty list only warns the user and returns. It is not treated as an error.
            If concursoPublicoTemporarioList Is Nothing OrElse concursoPublicoTemporarioList.Count = 0 Then
                MsgBox("A lista do concurso público temporário não foi informada.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' Only Pendente rows decide which contest is exported, and null entries are skipped.
            ' Rows marked Enviado or Inconsistente, such as those read from the CSV, never start
            ' an export on their own.
            Dim concursosPendentes = concursoPublicoTemporarioList.Where(
                Function(x) x IsNot Nothing AndAlso x.Status = Status.Pendente).ToList()

            If concursosPendentes.Count = 0 Then
                MsgBox("Não existem dados pendentes para gerar o XML.", MsgBoxStyle.Information)
                Exit Sub
            End If

            ' Collects the distinct Id values among pending rows. For example, pending rows for
            ' contests 7 and 9 give two Ids, and the export stops because one file may hold only
            ' one contest.
            Dim idsConcurso = concursosPendentes. _
                Select(Function(x) x.Id). _
                Distinct().ToList()

            If idsConcurso.Count > 1 Then
                Throw New Exception(
                    "Foram encontrados dados de mais de um concurso público temporário pendente." & vbCrLf & vbCrLf &
                    "O XML permite somente um concurso por arquivo." & vbCrLf & vbCrLf &
                    "Quantidade encontrada: " & idsConcurso.Count.ToString
                )
            End If

            Dim idConcursoGerar = idsConcurso.First()

            ' Once the contest is chosen, all of its rows are used whatever their status, so a
            ' non-pending row with the same Id still contributes functions and classified people.
            Dim concursosDoConcurso = concursoPublicoTemporarioList.Where(
                Function(x) x IsNot Nothing AndAlso x.Id = idConcursoGerar
            ).ToList()

            ' The first row stands for the whole contest. Number, year, initial validity period,
            ' edital data and extension data are read only from it, so rows of one contest are
            ' expected to agree on these fields.
            Dim concursoBase = concursosDoConcurso.FirstOrDefault()

            If concursoBase Is Nothing Then
                Throw New Exception("Não foi possível localizar os dados do concurso público temporário.")
            End If

            Dim numeroProcessoSelecao = Convert.ToString(concursoBase.NumeroProcessoSelecao).Trim()
            Dim anoProcessoSelecao As Integer
            Dim anoPrazoValidadeInicial As Integer
            Dim mesPrazoValidadeInicial As Integer
            Dim diaPrazoValidadeInicial As Integer

            If String.IsNullOrWhiteSpace(numeroProcessoSelecao) Then
                Throw New Exception("O número do processo de seleção não foi informado.")
            End If

            ' The selection year must parse as an integer greater than zero. Text such as "abc",
            ' or 0, is rejected, and the message quotes the value found.
            If Not Integer.TryParse(Convert.ToString(concursoBase.AnoProcessoSelecao), anoProcessoSelecao) OrElse anoProcessoSelecao <= 0 Then
                Throw New Exception(
                    "O ano do processo de seleção é inválido." & vbCrLf &
                    "Valor informado: " & Convert.ToString(concursoBase.AnoProcessoSelecao)
                )
            End If

            ' Each part of the initial validity period must be a whole number of zero or more. The
            ' three parts are checked separately, so the message names the part that failed.
            If Not Integer.TryParse(Convert.ToString(concursoBase.AnoPrazo), anoPrazoValidadeInicial) OrElse anoPrazoValidadeInicial < 0 Then
                Throw New Exception("O ano do prazo de validade inicial é inválido.")
            End If

            If Not Integer.TryParse(Convert.ToString(concursoBase.MesPrazo), mesPrazoValidadeInicial) OrElse mesPrazoValidadeInicial < 0 Then
                Throw New Exception("O mês do prazo de validade inicial é inválido.")
            End If

            If Not Integer.TryParse(Convert.ToString(concursoBase.DiaPrazo), diaPrazoValidadeInicial) OrElse diaPrazoValidadeInicial < 0 Then
                Throw New Exception("O dia do prazo de validade inicial é inválido.")
            End If

            ' The period counts as missing only when all three parts are zero. One non-zero part
            ' is enough, so year 2, month 0, day 0 passes.
            If anoPrazoValidadeInicial = 0 AndAlso mesPrazoValidadeInicial = 0 AndAlso diaPrazoValidadeInicial = 0 Then
                Throw New Exception("O prazo de validade inicial não foi informado.")
            End If

            ' Months may go up to 11 and days up to 30. Month 6 with day 30 passes, while month 12
            ' or day 31 stops the export before any XML text is built.
            If mesPrazoValidadeInicial > 11 Then
                Throw New Exception("O mês do prazo de validade inicial não pode ser maior que 11.")
            End If

            If diaPrazoValidadeInicial > 30 Then
                Throw New Exception("O dia do prazo de validade inicial não pode ser maior que 30.")
            End If

            Dim anoPrazoPrevistoProrrogacao As Integer = 0
            Dim mesPrazoPrevistoProrrogacao As Integer = 0
            Dim diaPrazoPrevistoProrrogacao As Integer = 0
            Dim possuiPrevisaoProrrogacao As Boolean = False

            Dim dataPublicacaoEditalString = Convert.ToString(concursoBase.DataPublicacaoEdital).Trim()
            Dim meioPublicacaoEdital = Convert.ToString(concursoBase.MeioPublicacaoEdital).Trim()
            Dim dataPublicacaoEdital As Date
            Dim possuiDataPublicacaoEdital As Boolean
            Dim possuiEdital As Boolean

            ' A value that converts to text, parses back as a date and is later than Date.MinValue
            ' counts as a real publication date. An empty value or the default date counts as
            ' none.
            possuiDataPublicacaoEdital =
                Date.TryParse(dataPublicacaoEditalString, dataPublicacaoEdital) AndAlso
                dataPublicacaoEdital > Date.MinValue

            ' The edital block is all or nothing. It is written when either the date or the medium
            ' is present, and then both must be valid. With both absent the block is left out, and
            ' a date without a medium, or a medium without a date, throws.
            possuiEdital = possuiDataPublicacaoEdital OrElse Not String.IsNullOrWhiteSpace(meioPublicacaoEdital)

            If possuiEdital Then
                If Not possuiDataPublicacaoEdital Then
                    Throw New Exception(
                        "A data de publicação do edital não foi informada ou é inválida." & vbCrLf &
                        "Valor informado: " & dataPublicacaoEditalString
                    )
                End If

                If String.IsNullOrWhiteSpace(meioPublicacaoEdital) Then
                    Throw New Exception("O meio de publicação do edital não foi informado.")
                End If

                ' The 255 limit is counted in characters of the trimmed text, before any escaping
                ' makes it longer.
                If meioPublicacaoEdital.Length > 255 Then
                    Throw New Exception("O meio de publicação do edital ultrapassa 255 caracteres.")
                End If
            End If

            ' Gives one entry per distinct trimmed CodigoCargo, in order of first appearance, and
            ' the first row of each cargo supplies its vacancy count and points flag. For example,
            ' rows with cargos "101", "101 " and "102" give two functions.
            Dim listaFuncoes = concursosDoConcurso. _
                Where(Function(x) Not String.IsNullOrWhiteSpace(Convert.ToString(x.CodigoCargo))). _
                GroupBy(Function(x) Convert.ToString(x.CodigoCargo).Trim()). _
                Select(Function(g) g.First()). _
                ToList()

            If listaFuncoes.Count = 0 Then
                Throw New Exception("Nenhuma função foi informada para o concurso público temporário.")
            End If

            ' A row counts as classified only when it has a cargo code and its CPF contains at
            ' least one digit. Formatting characters in the CPF are ignored here, and its length
            ' is checked only when the row is written.
            Dim classificados = concursosDoConcurso.
                Where(Function(x) Not String.IsNullOrWhiteSpace(Convert.ToString(x.CodigoCargo)) AndAlso
                                  Not String.IsNullOrWhiteSpace(SomenteNumeros(Convert.ToString(x.CpfClassificado)))).
                ToList()

            ' Counts distinct cargo and CPF pairs, which is exactly how many Classificado elements
            ' the loops below write, and uses that count to size the progress bar. For example,
            ' cargo "101" with CPF "123.456.789-01" gives the key "101|12345678901", the same key
            ' as the unformatted CPF.
            Dim totalClassificados As Integer = classificados.
                GroupBy(Function(x) Convert.ToString(x.CodigoCargo).Trim() & "|" &
                                    SomenteNumeros(Convert.ToString(x.CpfClassificado))).
                Count()

            Dim xml As New StringBuilder
            ' The file name carries only the day, so a second export on the same day for the same
            ' entity and year replaces the first, because the writer below opens the file with
            ' append set to False.
            Dim nomeArquivo As String = "ConcursoPublicoTemporarioXML-" & Today.ToString("dd-MM-yyyy") & ".xml"
            ' The folder is CaminhoB\Audesp\<entity name>\ConcursoPublicoTemporario\<year>\. The
            ' trailing separator lets Path.Combine simply append the file name.
            Dim nomePasta As String = CadSis.CaminhoB & "\Audesp\" & CadSis.NomeEntidade &
                                      "\ConcursoPublicoTemporario\" & CadSis.Ano & "\"
            Dim caminho As String

            ' VerificaCaminho is given the folder before anything is written, and the writer below
            ' needs that folder to exist.
            CadSis.VerificaCaminho(nomePasta)
            caminho = IO.Path.Combine(nomePasta, nomeArquivo)

            With MdiPrincipal
                .lblTexto.Text = "Gerando XML de Concurso Público Temporário..."
                .BarraCarregamento.EditValue = 0
                ' Math.Max keeps the maximum at 1 or more when no one is classified, so the bar
                ' never has an empty range. The step near the end fills the bar in that case.
                .BarraCarregamento.Properties.Maximum = Math.Max(totalClassificados, 1)

                ' The declared ISO-8859-1 must match the encoding of the StreamWriter below. The
                ' text stays a .NET string until it is written, and only then becomes Latin-1
                ' bytes.
                xml.AppendLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")

                ' The root declares every prefix used below. cpt marks the contest's own elements,
                ' lcl the classification fields, pro the extension fields, gen the descriptor
                ' items and CPF numbers, and ap the period, entity and function fields.
                ' schemaLocation names the XSD for CadSis.Ano, which is the same file name
                ' validated at the end.
                xml.AppendLine("<cpt:ConcursoPublicoTemporario")
                xml.AppendLine("    xmlns:cpt=""http://www.tce.sp.gov.br/audesp/xml/concursopublicotemporario""")
                xml.AppendLine("    xmlns:lcl=""http://www.tce.sp.gov.br/audesp/xml/listaclassificacao""")
                xml.AppendLine("    xmlns:pro=""http://www.tce.sp.gov.br/audesp/xml/prazoprorrogacao""")
                xml.AppendLine("    xmlns:gen=""http://www.tce.sp.gov.br/audesp/xml/generico""")
                xml.AppendLine("    xmlns:ap=""http://www.tce.sp.gov.br/audesp/xml/atospessoal""")
                xml.AppendLine("    xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""")
                xml.AppendLine("    xsi:schemaLocation=""http://www.tce.sp.gov.br/audesp/xml/concursopublicotemporario ../processoselecao/AUDESP_CONCURSO_PUBLICO_TEMPORARIO_" & CadSis.Ano & "_A.XSD"">")

                xml.AppendLine("    <cpt:Descritor>")
                xml.AppendLine("        <gen:AnoExercicio>" & CadSis.Ano.ToString & "</gen:AnoExercicio>")
                xml.AppendLine("        <gen:TipoDocumento>Concurso Público Temporário</gen:TipoDocumento>")
                xml.AppendLine("        <gen:Entidade>" & EscaparXML(Convert.ToString(CadSis.CodEntidade).Trim()) & "</gen:Entidade>")
                ' Municipality codes are left-padded with zeros to four characters, so "12"
                ' becomes "0012", and a code of four or more characters is left unchanged.
                ' DataCriacaoXML is the current date in yyyy-MM-dd form.
                xml.AppendLine("        <gen:Municipio>" & Convert.ToString(CadSis.CodMunicipio).Trim().PadLeft(4, "0"c) & "</gen:Municipio>")
                xml.AppendLine("        <gen:DataCriacaoXML>" & Now.ToString("yyyy-MM-dd") & "</gen:DataCriacaoXML>")
                xml.AppendLine("    </cpt:Descritor>")

                xml.AppendLine("   <cpt:IdentificacaoConcursoPublicoTemporario>")
                xml.AppendLine("       <ap:numeroProcessoSelecao>" & EscaparXML(numeroProcessoSelecao) & "</ap:numeroProcessoSelecao>")
                xml.AppendLine("       <ap:anoProcessoSelecao>" & anoProcessoSelecao.ToString & "</ap:anoProcessoSelecao>")
                xml.AppendLine("   </cpt:IdentificacaoConcursoPublicoTemporario>")

                ' The initial period is always written, using the three parts already checked.
                ' Dates anywhere in the file use an explicit yyyy-MM-dd format, so the output does
                ' not depend on the machine's date settings.
                xml.AppendLine("   <cpt:DadosConcursoPublicoTemporario>")
                xml.AppendLine("       <cpt:prazoValidadeInicial>")
                xml.AppendLine("           <ap:anoPrazo>" & anoPrazoValidadeInicial.ToString & "</ap:anoPrazo>")
                xml.AppendLine("           <ap:mesPrazo>" & mesPrazoValidadeInicial.ToString & "</ap:mesPrazo>")
                xml.AppendLine("           <ap:diaPrazo>" & diaPrazoValidadeInicial.ToString & "</ap:diaPrazo>")
                xml.AppendLine("       </cpt:prazoValidadeInicial>")

                If possuiPrevisaoProrrogacao Then
                    xml.AppendLine("        <cpt:prazoPrevistoProrrogacao>")
                    xml.AppendLine("            <ap:anoPrazo>" & anoPrazoPrevistoProrrogacao.ToString & "</ap:anoPrazo>")
                    xml.AppendLine("            <ap:mesPrazo>" & mesPrazoPrevistoProrrogacao.ToString & "</ap:mesPrazo>")
                    xml.AppendLine("            <ap:diaPrazo>" & diaPrazoPrevistoProrrogacao.ToString & "</ap:diaPrazo>")
                    xml.AppendLine("        </cpt:prazoPrevistoProrrogacao>")
                End If

                If possuiEdital Then
                    xml.AppendLine("        <cpt:edital>")
                    xml.AppendLine("            <cpt:dataPublicacaoEdital>" & dataPublicacaoEdital.ToString("yyyy-MM-dd") & "</cpt:dataPublicacaoEdital>")
                    xml.AppendLine("            <cpt:meioPublicacaoEdital>" & EscaparXML(meioPublicacaoEdital) & "</cpt:meioPublicacaoEdital>")
                    xml.AppendLine("        </cpt:edital>")
                End If

                xml.AppendLine("   </cpt:DadosConcursoPublicoTemporario>")

                xml.AppendLine("       <cpt:ListaFuncoes>")

                ' Writes one Funcao per entry of listaFuncoes. The checks inside run while the
                ' text is still only in memory, so a failure here also leaves no file.
                For Each itemFuncao In listaFuncoes
                    Dim codigoFuncao = Convert.ToString(itemFuncao.CodigoCargo).Trim()

                    If String.IsNullOrWhiteSpace(codigoFuncao) Then
                        Throw New Exception("Foi encontrada uma função sem código.")
                    End If

                    ' The points flag is written as trimmed, escaped text. Its content is not
                    ' checked, and only an empty value is rejected.
                    Dim permiteAtribPontoTitulo = Convert.ToString(itemFuncao.PermiteAtribPontoTitulo).Trim()

                    If String.IsNullOrWhiteSpace(permiteAtribPontoTitulo) Then
                        Throw New Exception(
                            "Não foi informado se a função permite atribuição de pontos por título." & vbCrLf &
                            "Função: " & codigoFuncao
                        )
                    End If

                    Dim numVagasCargoFuncao As Integer

                    ' The vacancy count must be an integer of zero or more, so zero vacancies is
                    ' accepted.
                    If Not Integer.TryParse(Convert.ToString(itemFuncao.NumVagasCargoFuncao), numVagasCargoFuncao) OrElse numVagasCargoFuncao < 0 Then
                        Throw New Exception(
                            "A quantidade de vagas da função é inválida." & vbCrLf &
                            "Função: " & codigoFuncao & vbCrLf &
                            "Quantidade informada: " & Convert.ToString(itemFuncao.NumVagasCargoFuncao)
                        )
                    End If

                    ' An empty expected-entity code falls back to the entity set in CadSis.
                    Dim codigoEntidadePrevista = Convert.ToString(itemFuncao.CodigoEntidadePrevista).Trim()

                    If String.IsNullOrWhiteSpace(codigoEntidadePrevista) Then
                        codigoEntidadePrevista = Convert.ToString(CadSis.CodEntidade).Trim()
                    End If

                    ' Padding happens before the emptiness test, so the test trims the raw value
                    ' again. An empty code would pad to "0000" and never look empty. An empty code
                    ' therefore falls back to CadSis.CodMunicipio, which is padded the same way.
                    Dim codigoMunicipioEntidadePrevista As String = Convert.ToString(itemFuncao.CodigoMunicipioEntidadePrevista).Trim().PadLeft(4, "0"c)

                    If String.IsNullOrWhiteSpace(Convert.ToString(itemFuncao.CodigoMunicipioEntidadePrevista).Trim()) Then
                        codigoMunicipioEntidadePrevista = Convert.ToString(CadSis.CodMunicipio).Trim().PadLeft(4, "0"c)
                    End If

                    xml.AppendLine("        <cpt:Funcao>")
                    xml.AppendLine("            <cpt:FuncaoEdital>")
                    xml.AppendLine("                <ap:EntidadePrevista>")
                    xml.AppendLine("                    <ap:CodigoEntidadePrevista>" & EscaparXML(codigoEntidadePrevista) & "</ap:CodigoEntidadePrevista>")
                    xml.AppendLine("                    <ap:CodigoMunicipioEntidadePrevista>" & codigoMunicipioEntidadePrevista & "</ap:CodigoMunicipioEntidadePrevista>")
                    xml.AppendLine("                </ap:EntidadePrevista>")
                    xml.AppendLine("                <ap:codigoFuncao>" & EscaparXML(codigoFuncao) & "</ap:codigoFuncao>")
                    xml.AppendLine("            </cpt:FuncaoEdital>")
                    xml.AppendLine("            <cpt:permiteAtribPontoTitulo>" & EscaparXML(permiteAtribPontoTitulo) & "</cpt:permiteAtribPontoTitulo>")
                    xml.AppendLine("            <cpt:numVagasCargoFuncao>" & numVagasCargoFuncao.ToString & "</cpt:numVagasCargoFuncao>")
                    xml.AppendLine("        </cpt:Funcao>")
                Next

                xml.AppendLine("    </cpt:ListaFuncoes>")

                ' Groups classified rows by trimmed cargo, so each cargo with at least one
                ' classified person gets one Classificacao element. A function listed in
                ' ListaFuncoes with no classified rows gets none.
                Dim gruposClassificacao =
                    classificados.GroupBy(Function(x) Convert.ToString(x.CodigoCargo).Trim())

                For Each grupoCargo In gruposClassificacao
                    ' The homologation data for a cargo come only from its first classified row,
                    ' so the other rows of that cargo are read only for their people.
                    Dim concursoCargo = grupoCargo.First()
                    Dim codigoCargoClassificacao = Convert.ToString(concursoCargo.CodigoCargo).Trim()
                    Dim dataAtoHomologacao As Date
                    Dim dataValidadeInicialClassificacao As Date
                    Dim dataPublicacaoListaClassificacao As Date
                    Dim dataPublicacaoHomologacao As Date
                    Dim possuiDataPublicacaoListaClassificacao As Boolean
                    Dim possuiDataPublicacaoHomologacao As Boolean

                    ' The homologation act date and the initial validity date are required for
                    ' each cargo. The list publication date and the homologation publication date
                    ' are optional, and their elements are left out when no valid date is found.
                    If Not Date.TryParse(Convert.ToString(concursoCargo.DataAtoHomologacaoConcurso), dataAtoHomologacao) OrElse dataAtoHomologacao <= Date.MinValue Then
                        Throw New Exception("A data do ato de homologação é inválida." & vbCrLf & "Função: " & codigoCargoClassificacao)
                    End If

                    If Not Date.TryParse(Convert.ToString(concursoCargo.DataValidadeInicial), dataValidadeInicialClassificacao) OrElse dataValidadeInicialClassificacao <= Date.MinValue Then
                        Throw New Exception("A data de validade inicial da classificação é inválida." & vbCrLf & "Função: " & codigoCargoClassificacao)
                    End If

                    possuiDataPublicacaoListaClassificacao =
                        Date.TryParse(Convert.ToString(concursoCargo.DataPublicacaoListaClassificacao), dataPublicacaoListaClassificacao) AndAlso
                        dataPublicacaoListaClassificacao > Date.MinValue

                    possuiDataPublicacaoHomologacao =
                        Date.TryParse(Convert.ToString(concursoCargo.DataPublicacaoHomologacao), dataPublicacaoHomologacao) AndAlso
                        dataPublicacaoHomologacao > Date.MinValue

                    ' Only the digits of the responsible person's CPF are kept, and exactly 11
                    ' must remain. "123.456.789-01" passes and a 10-digit value throws. For rows
                    ' loaded by LerBase every cargo carries the same CPF, so this check passes or
                    ' fails for all of them alike.
                    Dim cpfResponsavelHomologacao = SomenteNumeros(Convert.ToString(concursoCargo.CpfResponsavelHomologacao))

                    If cpfResponsavelHomologacao.Length <> 11 Then
                        Throw New Exception(
                            "O CPF do responsável pela homologação é inválido." & vbCrLf &
                            "Função: " & codigoCargoClassificacao & vbCrLf &
                            "CPF informado: " & cpfResponsavelHomologacao
                        )
                    End If

                    ' A cargo code for the responsible person is required. In LerBase it is looked
                    ' up in AFPAI07 by the contest's CodigoResponsavelHomologacao for the same
                    ' company, firm, year and month, so a responsible person without such a row
                    ' makes this check fail.
                    Dim codigoCargoResponsavelHomologacao = Convert.ToString(concursoCargo.CodigoCargoResponsavelHomologacao).Trim()

                    If String.IsNullOrWhiteSpace(codigoCargoResponsavelHomologacao) Then
                        Throw New Exception(
                            "O código do cargo do responsável pela homologação não foi informado." & vbCrLf &
                            "Função classificada: " & codigoCargoClassificacao
                        )
                    End If

                    ' Uses the same CadSis fallbacks as the function list. Here the municipality
                    ' is trimmed, tested, then padded, which gives the same result as the earlier
                    ' order.
                    Dim codigoEntidadePrevistaClassificacao = Convert.ToString(concursoCargo.CodigoEntidadePrevista).Trim()

                    If String.IsNullOrWhiteSpace(codigoEntidadePrevistaClassificacao) Then
                        codigoEntidadePrevistaClassificacao = Convert.ToString(CadSis.CodEntidade).Trim()
                    End If

                    Dim codigoMunicipioEntidadePrevistaClassificacao = Convert.ToString(concursoCargo.CodigoMunicipioEntidadePrevista).Trim()

                    If String.IsNullOrWhiteSpace(codigoMunicipioEntidadePrevistaClassificacao) Then
                        codigoMunicipioEntidadePrevistaClassificacao = Convert.ToString(CadSis.CodMunicipio).Trim()
                    End If

                    codigoMunicipioEntidadePrevistaClassificacao = codigoMunicipioEntidadePrevistaClassificacao.PadLeft(4, "0"c)

                    xml.AppendLine("    <cpt:Classificacao>")
                    xml.AppendLine("        <cpt:DadosClassificacao>")
                    xml.AppendLine("            <lcl:CargoFuncaoEdital>")
                    xml.AppendLine("                <ap:EntidadePrevista>")
                    xml.AppendLine("                    <ap:CodigoEntidadePrevista>" & EscaparXML(codigoEntidadePrevistaClassificacao) & "</ap:CodigoEntidadePrevista>")
                    xml.AppendLine("                    <ap:CodigoMunicipioEntidadePrevista>" & codigoMunicipioEntidadePrevistaClassificacao & "</ap:CodigoMunicipioEntidadePrevista>")
                    xml.AppendLine("                </ap:EntidadePrevista>")
                    xml.AppendLine("                <ap:codigoFuncao>" & EscaparXML(codigoCargoClassificacao) & "</ap:codigoFuncao>")
                    xml.AppendLine("            </lcl:CargoFuncaoEdital>")

                    If possuiDataPublicacaoListaClassificacao Then
                        xml.AppendLine(
                            "            <lcl:dataPublicacaoListaClassificacao>" &
                            dataPublicacaoListaClassificacao.ToString("yyyy-MM-dd") &
                            "</lcl:dataPublicacaoListaClassificacao>")
                    End If

                    xml.AppendLine("            <lcl:dataAtoHomologacaoConcurso>" & dataAtoHomologacao.ToString("yyyy-MM-dd") & "</lcl:dataAtoHomologacaoConcurso>")
                    xml.AppendLine("            <lcl:dataValidadeInicial>" & dataValidadeInicialClassificacao.ToString("yyyy-MM-dd") & "</lcl:dataValidadeInicial>")

                    If possuiDataPublicacaoHomologacao Then
                        xml.AppendLine(
                            "            <lcl:dataPublicacaoHomologacao>" &
                            dataPublicacaoHomologacao.ToString("yyyy-MM-dd") &
                            "</lcl:dataPublicacaoHomologacao>")
                    End If

                    ' Both CPF elements carry the fixed attribute Tipo="02", and only the 11
                    ' digits go inside Numero.
                    xml.AppendLine("            <lcl:cpfResponsavelHomologacao Tipo=""02"">")
                    xml.AppendLine("                <gen:Numero>" & cpfResponsavelHomologacao & "</gen:Numero>")
                    xml.AppendLine("            </lcl:cpfResponsavelHomologacao>")
                    xml.AppendLine("            <lcl:codigoCargoResponsavelHomologacao>" & EscaparXML(codigoCargoResponsavelHomologacao) & "</lcl:codigoCargoResponsavelHomologacao>")
                    xml.AppendLine("        </cpt:DadosClassificacao>")

                    xml.AppendLine("        <cpt:Classificados>")

                    ' Within one cargo each CPF appears once: duplicates, formatted or not,
                    ' collapse to their first row. The remaining rows are sorted by
                    ' OrdemClassificacao before writing, so orders 3, 1, 2 come out as 1, 2, 3.
                    Dim classificadosCargo =
                        grupoCargo.
                        GroupBy(Function(x) SomenteNumeros(Convert.ToString(x.CpfClassificado))).
                        Select(Function(g) g.First()).
                        OrderBy(Function(x) x.OrdemClassificacao).
                        ToList()

                    For Each itemClassificado In classificadosCargo
                        Dim cpfClassificado = SomenteNumeros(Convert.ToString(itemClassificado.CpfClassificado))
                        Dim nomeClassificado As String
                        Dim ordemClassificacao As Integer

                        ' The earlier filter only required at least one digit, so a short or long
                        ' CPF reaches this point and stops the export, with the function and the
                        ' digits in the message.
                        If cpfClassificado.Length <> 11 Then
                            Throw New Exception(
                                "O CPF do classificado é inválido." & vbCrLf &
                                "Função: " & codigoCargoClassificacao & vbCrLf &
                                "CPF informado: " & cpfClassificado
                            )
                        End If

                        nomeClassificado = Convert.ToString(itemClassificado.NomeClassificado).Trim()

                        If String.IsNullOrWhiteSpace(nomeClassificado) Then
                            Throw New Exception(
                                "O nome do classificado não foi informado." & vbCrLf &
                                "CPF: " & cpfClassificado
                            )
                        End If

                        If nomeClassificado.Length > 255 Then
                            Throw New Exception(
                                "O nome do classificado ultrapassa 255 caracteres." & vbCrLf &
                                "CPF: " & cpfClassificado
                            )
                        End If

                        ' The order must be an integer greater than zero. Zero, a negative number
                        ' or text throws and names the person concerned.
                        If Not Integer.TryParse(Convert.ToString(itemClassificado.OrdemClassificacao), ordemClassificacao) OrElse ordemClassificacao <= 0 Then
                            Throw New Exception(
                                "A ordem de classificação é inválida." & vbCrLf &
                                "Classificado: " & nomeClassificado & vbCrLf &
                                "Valor informado: " & Convert.ToString(itemClassificado.OrdemClassificacao)
                            )
                        End If

                        xml.AppendLine("            <lcl:Classificado>")
                        xml.AppendLine("                <lcl:cpfClassificado Tipo=""02"">")
                        xml.AppendLine("                    <gen:Numero>" & cpfClassificado & "</gen:Numero>")
                        xml.AppendLine("                </lcl:cpfClassificado>")
                        xml.AppendLine("                <lcl:nomeClassificado>" & EscaparXML(nomeClassificado) & "</lcl:nomeClassificado>")
                        xml.AppendLine("                <lcl:ordemClassificacao>" & ordemClassificacao.ToString & "</lcl:ordemClassificacao>")
                        xml.AppendLine("            </lcl:Classificado>")

                        ' Advances one step per person written. Across all cargos this reaches
                        ' totalClassificados, the bar's maximum, because both count distinct cargo
                        ' and CPF pairs.
                        .BarraCarregamento.EditValue = CInt(.BarraCarregamento.EditValue) + 1
                    Next

                    xml.AppendLine("        </cpt:Classificados>")
                    xml.AppendLine("    </cpt:Classificacao>")
                Next

                Dim anoPrazoProrrogacao As Integer
                Dim mesPrazoProrrogacao As Integer
                Dim diaPrazoProrrogacao As Integer
                Dim possuiDataPublicacaoProrrogacao As Boolean
                Dim dtPublicProrrogConcursoString As String
                Dim dtPublicProrrogConcurso As Date

                ' The extension parts are parsed without checking the result, so a value that
                ' fails to parse leaves that part at 0.
                Integer.TryParse(Convert.ToString(concursoBase.AnodtPrazoProrrogValidade), anoPrazoProrrogacao)
                Integer.TryParse(Convert.ToString(concursoBase.MesdtPrazoProrrogValidade), mesPrazoProrrogacao)
                Integer.TryParse(Convert.ToString(concursoBase.DiadtPrazoProrrogValidade), diaPrazoProrrogacao)

                dtPublicProrrogConcursoString = Convert.ToString(concursoBase.DtPublicProrrogConcurso).Trim()

                ' The extension block depends only on its publication date. Without a parseable
                ' date later than Date.MinValue nothing is written, and the period parts are not
                ' checked at all.
                possuiDataPublicacaoProrrogacao =
                    Date.TryParse(dtPublicProrrogConcursoString, dtPublicProrrogConcurso) AndAlso
                    dtPublicProrrogConcurso > Date.MinValue

                ' With a publication date present, the extension period follows the same rules as
                ' the initial one: not all parts zero, month at most 11 and day at most 30.
                If possuiDataPublicacaoProrrogacao Then
                    If anoPrazoProrrogacao = 0 AndAlso mesPrazoProrrogacao = 0 AndAlso diaPrazoProrrogacao = 0 Then
                        Throw New Exception("Foi informada a data de publicação da prorrogação, mas o prazo prorrogado não foi informado.")
                    End If

                    If mesPrazoProrrogacao > 11 Then
                        Throw New Exception("O mês do prazo de prorrogação não pode ser maior que 11.")
                    End If

                    If diaPrazoProrrogacao > 30 Then
                        Throw New Exception("O dia do prazo de prorrogação não pode ser maior que 30.")
                    End If

                    xml.AppendLine("    <cpt:PrazoProrrogacao>")
                    xml.AppendLine("        <pro:dtPrazoProrrogValidade>")
                    xml.AppendLine("            <ap:anoPrazo>" & anoPrazoProrrogacao.ToString & "</ap:anoPrazo>")
                    xml.AppendLine("            <ap:mesPrazo>" & mesPrazoProrrogacao.ToString & "</ap:mesPrazo>")
                    xml.AppendLine("            <ap:diaPrazo>" & diaPrazoProrrogacao.ToString & "</ap:diaPrazo>")
                    xml.AppendLine("        </pro:dtPrazoProrrogValidade>")
                    xml.AppendLine("        <pro:dtPublicProrrogConcurso>" & dtPublicProrrogConcurso.ToString("yyyy-MM-dd") & "</pro:dtPublicProrrogConcurso>")
                    xml.AppendLine("    </cpt:PrazoProrrogacao>")
                End If

                xml.AppendLine("</cpt:ConcursoPublicoTemporario>")

                ' With no classified people the bar never moved, so it is set to 1, its maximum in
                ' that case, to show that the work is finished.
                If totalClassificados = 0 Then
                    .BarraCarregamento.EditValue = 1
                End If

                ' False replaces any existing file of the same name. Characters outside Latin-1 in
                ' names or other texts are written as the encoder's replacement character.
                Using sw As New System.IO.StreamWriter(caminho, False, System.Text.Encoding.GetEncoding("ISO-8859-1"))
                    sw.Write(xml.ToString())
                End Using

                ' Validation runs only when the year's XSD exists in the current user's profile
                ' folder. Otherwise the file stays as written and the user is told it was not
                ' validated. The same path is built in both places, so the two must change
                ' together.
                If System.IO.File.Exists("C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\processoselecao\AUDESP_CONCURSO_PUBLICO_TEMPORARIO_" & CadSis.Ano & "_A.XSD") = True Then
                    Dim errosValidacao As String = CadSis.ValidaXML(caminho, "C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\processoselecao\AUDESP_CONCURSO_PUBLICO_TEMPORARIO_" & CadSis.Ano & "_A.XSD")

                    ' An empty string from ValidaXML is treated as success. Any other
                    ' text is shown to the user as the list of validation errors.
                    If errosValidacao <> "" Then
                        MsgBox(errosValidacao, MsgBoxStyle.Exclamation)
                        .lblTexto.Text = "Arquivo XML gerado com erros!"
                    Else
                        MsgBox("Arquivo XML gerado com sucesso!", MsgBoxStyle.Information)
                        .lblTexto.Text = "Arquivo XML gerado com sucesso!"
                    End If
                Else
                    MsgBox("Não foi possível validar o arquivo XML." & vbCrLf & vbCrLf &
                           "O arquivo foi gerado, mas pode possuir erros em sua estrutura." & vbCrLf & vbCrLf &
                           "Favor verificar o campo 'Caminho XSD Coletor' na tela de Parâmetros AUDESP.",
                           MsgBoxStyle.Exclamation)
                    .lblTexto.Text = "Arquivo XML gerado, mas não validado!"
                End If

                ' The output folder opens in a maximised Explorer window after every write,
                ' whether validation passed, failed or was skipped.
                Shell("explorer.exe """ & nomePasta & """", AppWinStyle.MaximizedFocus)
            End With
        Catch ex As Exception
            ' Every Throw above arrives here, and its message, written for the user, is shown
            ' below a general heading. Since all checks come before the write, a rule failure
            ' leaves no new file.
            MsgBox("Erro ao gerar o XML de Concurso Público Temporário." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Applied to each free-text value placed in element content. Numbers, yyyy-MM-dd dates, CPF
    ''' digits and padded municipality codes are written without it.
    ''' </summary>
    Private Shared Function EscaparXML(valor As String) As String
        If String.IsNullOrEmpty(valor) Then
            Return String.Empty
        End If

        ' The ampersand must be replaced first. Otherwise the "&" inside the entities added by the
        ' later replacements would be escaped again: "<" would become "&amp;lt;" instead of
        ' "&lt;". Null or empty input returns an empty string.
        Return valor.
            Replace("&", "&amp;").
            Replace("<", "&lt;").
            Replace(">", "&gt;").
            Replace("""", "&quot;").
            Replace("'", "&apos;")
    End Function

    ''' <summary>
    ''' Keeps only the characters for which Char.IsDigit is true, in their original order, so
    ''' "123.456.789-01" becomes "12345678901". Null, empty or blank input gives an empty string,
    ''' which the callers treat as having no CPF. Char.IsDigit also accepts decimal digits from
    ''' other scripts.
    ''' </summary>
    Private Shared Function SomenteNumeros(valor As String) As String
        If String.IsNullOrWhiteSpace(valor) Then
            Return String.Empty
        End If

        Return New String(valor.Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function
End Class
