' Turns Audesp "Concurso Público Efetivo" data into on-screen rows and into one XML file. It reads
' a semicolon-separated CSV into rows marked Enviado or Inconsistente. It queries the database for
' the current company and period and appends those hits as Pendente rows to the same list. It then
' binds that list to a read-only DevExpress grid and writes an ISO-8859-1 XML for the single
' competition those Pendente rows belong to. State is shared through the MdiPrincipal form (file
' dialog, progress bar, grid, status label) and the CadSis globals (company, firm, year, month,
' entity, paths, counters, error tables). Only Pendente rows reach the XML, so rows that did not
' come from LerBase are never exported.
Imports Dapper
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Text
Imports System.Globalization

''' <summary>
''' Groups the CSV reader, the database reader, the grid layout, the XML export and a single insert.
''' LerBase and Insert run their Dapper commands through the banco object. Every method reports
''' progress and results through MdiPrincipal controls rather than return values alone.
''' </summary>
Public Class ConcursoPublicoEfetivoBusiness
    Inherits Connection

    ''' <summary>
    ''' Builds one row per data record of the CSV selected in the main form's file dialog. A
    ''' record's status depends only on whether its sixth field is empty. It returns Nothing, after
    ''' a critical message box, when anything outside the per-record loop fails, so callers must
    ''' check for Nothing before using the list.
    ''' </summary>
    Public Function LerCSV() As List(Of ConcursoPublicoEfetivo)
        Try
            Dim concursoPublicoEfetivoList As New List(Of ConcursoPublicoEfetivo)
            ' Depends on MdiPrincipal.OpenFileDialog1.FileName having been chosen before this
            ' call. An empty name makes FileInfo throw, which lands in the outer Catch and returns
            ' Nothing.
            Dim arquivo As New FileInfo(MdiPrincipal.OpenFileDialog1.FileName)
            ' The file is decoded with the platform default encoding, not UTF-8. Accented captions
            ' such as the title and header texts below only match when the file was saved in that
            ' same encoding.
            Dim leitor As New Microsoft.VisualBasic.FileIO.TextFieldParser(arquivo.FullName, System.Text.Encoding.Default)
            leitor.TextFieldType = FieldType.Delimited
            leitor.Delimiters = New String() {";"}
            ' With quoted fields enabled, a semicolon inside double quotes stays part of the field
            ' instead of splitting it, so the field positions used below stay stable.
            leitor.HasFieldsEnclosedInQuotes = True
            Dim linha As String()
            Dim concursoCsv As ConcursoPublicoEfetivo
            Dim enviado As Integer
            Do While Not leitor.EndOfData
                Try
                    ' ReadFields throws on a record it cannot parse. The inner Catch swallows that
                    ' error, so the record is silently dropped while the progress bar still
                    ' advances.
                    linha = leitor.ReadFields()
                    ' Skips the report title line, the column header line whose first cell is
                    ' "Município", and any record with an empty first cell. The empty Then branch
                    ' is the skip, and only the Else branch builds a row.
                    If linha(0) = "Cadastro de Concurso Público Efetivo" Or linha(0) = "Município" Or linha(0) = "" Then

                    Else
                        concursoCsv = New ConcursoPublicoEfetivo

                        ' Only the first two cells, municipality and entity description, are
                        ' copied from the CSV. Every other property of a CSV row keeps its default
                        ' value.
                        concursoCsv.Municipio = linha(0)
                        concursoCsv.EntidadeDescricao = linha(1)
                        ' The sixth cell (index 5) alone decides the status. A record with fewer
                        ' than six cells throws IndexOutOfRangeException here and is dropped by
                        ' the inner Catch. For example, "A;B;C" yields three fields and no row.
                        If linha(5) = "" Then
                            enviado = 0
                        Else
                            enviado = 1
                        End If
                        ' Pumps pending window messages so the form keeps repainting during long
                        ' files. Button clicks are also processed, so handlers must not start a
                        ' second read while this loop runs.
                        Application.DoEvents()
                        ' An empty sixth cell marks the row Inconsistente with the cancel icon.
                        ' Both branches below leave CadSis.Total exactly one higher (0 becomes 1,
                        ' 4 becomes 5). The counter is never reset in this method, so repeated
                        ' reads keep accumulating.
                        If enviado = 0 Then
                            concursoCsv.Status = EnumHelper.Status.Inconsistente
                            concursoCsv.StatusDescricao = EnumHelper.Status.Inconsistente.ToString
                            concursoCsv.Image = My.Resources.cancel_blue
                            If CadSis.Total = 0 Then
                                CadSis.Total = 1
                            Else
                                CadSis.Total = CadSis.Total + 1
                            End If
                        ElseIf enviado = 1 Then
                            ' A non-empty sixth cell marks the row Enviado with the ok icon. These
                            ' rows are not Pendente, so the XML export ignores them.
                            concursoCsv.Status = EnumHelper.Status.Enviado
                            concursoCsv.StatusDescricao = EnumHelper.Status.Enviado.ToString
                            concursoCsv.Image = My.Resources.ok
                        End If
                        concursoPublicoEfetivoList.Add(concursoCsv)
                        concursoCsv = New ConcursoPublicoEfetivo
                    End If
                Catch ex As Exception

                End Try

                ' Runs once per record read, including skipped header lines and dropped records.
                ' The bar therefore counts physical records, not the rows that end up in the list.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Loop
            leitor.Close()
            Application.DoEvents()
            ' Hides the loading indicator only on the success path. The Catch below returns
            ' without touching it.
            MdiPrincipal.pbLoading.Visible = False
            Return concursoPublicoEfetivoList
        Catch ex As Exception
            MsgBox("Erro ao Ler CSV de Concurso Público Efetivo. Favor informar a EldeVan!", MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends one Pendente row per database hit to the list passed in and returns that same list
    ''' instance. Existing CSV rows stay in it alongside the new ones. The sql argument is spliced
    ''' verbatim after the last WHERE condition, so it must be empty or begin with a connector such
    ''' as "AND". If the query fails, the message box is shown and Nothing is returned.
    ''' </summary>
    Public Function LerBase(concursoPublicoEfetivoList As List(Of ConcursoPublicoEfetivo), sql As String) As List(Of ConcursoPublicoEfetivo)
        Try
            ' Filters on active staff (ATIVID = 0) of CadSis company, firm, year and month,
            ' excluding PensaoJudicial = 'S'. Because C.TIPO and A6.ExercicioAtividade appear in
            ' WHERE, rows lacking a matching Concurso or AFPAI06 record are removed, as with inner
            ' joins. Each DATEDIFF counts calendar boundaries separately: two dates 14 months
            ' apart give a MONTH value of 14, not 2. CpfResponsavelHomologacao is the CPF on the
            ' highest-Codigo ResponsavelInformacoesEletronica row, so it is the same on every row.
            Dim tempList As List(Of ConcursoPublicoEfetivo) = banco.Query(Of ConcursoPublicoEfetivo)(String.Format(
                "SELECT DISTINCT C.NUMERO AS NumeroProcessoSelecao, C.ANO AS AnoProcessoSelecao, C.VagasEspeciaisAfro, C.VagasEspeciaisDef, C.CodigoFatorArredondamento, " &
                "DATEDIFF( YEAR, C.DataPublicacaoEdital, C.DATA ) AS AnoPrazoValidadeInic, DATEDIFF( MONTH, C.DataPublicacaoEdital, C.DATA ) AS MesPrazoValidadeInic, DATEDIFF( DAY, C.DataPublicacaoEdital, C.DATA ) AS DiaPrazoValidadeInic, " &
                "DATEDIFF( YEAR, C.DataPublicacaoEdital, C.Validade ) AS AnoPrazoPrevistoPror, DATEDIFF( MONTH, C.DataPublicacaoEdital, C.Validade ) AS MesPrazoPrevistoPror, DATEDIFF( DAY, C.DataPublicacaoEdital, C.Validade ) AS DiaPrazoPrevistoPror, " &
                "C.DataPublicacaoEdital, C.MeioPublicacaoEdital, A7.CGFUNCAO AS CodigoCargo, C.PermiteAtribPontoTitulo, A6.VAGAS AS NumVagasCargoFuncao, " &
                "A9.CHAPA AS Codigo, A9.NOME AS NomeClassificado, A9.DTNASC AS DataNascimento, A9.CPF AS CpfClassificado, A6.CodigoTCE, T.IdConcurso, C.ID, C.TIPO, C.DATA, " &
                "C.DataPublicacaoListaClassificacao, C.DataAtoHomologacaoConcurso, C.DataValidadeInicial, C.DataPublicacaoHomologacao, " &
                "( SELECT TOP 1 CPF FROM ResponsavelInformacoesEletronica ORDER BY Codigo DESC ) AS CpfResponsavelHomologacao, " &
                "( SELECT AN.CGFUNCAO AS CodigoCargo FROM AFPAI07 AN WHERE AN.CODEMP = A7.CodEmp AND AN.CODFIRMA = A7.CodFirma AND AN.ANO = A7.ANO AND AN.MES = A7.MES AND AN.CHAPA = C.CodigoResponsavelHomologacao ) AS CodigoCargoResponsavelHomologacao, " &
                "T.ClassificacaoConcurso AS OrdemClassificacao, T.CodigoTipoGrupoEspecial, " &
                "DATEDIFF( YEAR, C.DataPublicacaoEdital, C.ProrrogadoData ) AS AnodtPrazoProrrogValidade, DATEDIFF( MONTH, C.DataPublicacaoEdital, C.ProrrogadoData ) AS MesdtPrazoProrrogValidade, DATEDIFF( DAY, C.DataPublicacaoEdital, C.ProrrogadoData ) AS DiadtPrazoProrrogValidade, " &
                "C.ProrrogadoData AS DtPublicProrrogConcurso " &
                "FROM AFPAI09 A9 INNER JOIN AFPAI07 A7 ON A9.CODEMP = A7.CODEMP AND A9.CODFIRMA = A7.CODFIRMA AND A9.CHAPA = A7.chapa " &
                "LEFT JOIN TrabalhadorAdmissao T ON T.CODEMP = A7.CODEMP AND T.CODFIRMA = A7.CODFIRMA AND T.CHAPA = A7.CHAPA " &
                "LEFT JOIN Concurso C ON C.ID = T.IdConcurso " &
                "LEFT JOIN AFPAI06 A6 ON A7.CODEMP = A6.CODEMP AND A7.CODFIRMA = A6.CODFIRMA AND A7.ANO = A6.ANO AND A7.MES = A6.MES AND A7.CGFUNCAO = A6.CODFUN " &
                "LEFT JOIN HistoricoVagas HV ON HV.Codfun = A6.CODFUN AND HV.CodEmp = A6.Codemp AND HV.CodFirma = A6.CODFIRMA AND HV.TipoAlteracao = 1 " &
                "WHERE A7.CODEMP = @CodEmp AND A7.CODFIRMA = @CodFirma AND A7.ANO = @Ano AND A7.MES = @Mes AND A7.ATIVID = 0 " &
                "AND ( A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL ) AND A6.ExercicioAtividade = 1 AND C.TIPO = 'Concurso Público Efetivo' {0}", sql),
                New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).ToList()
            ' Restarts the progress bar and sizes it to the query result, so the loop below fills
            ' it exactly once.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = tempList.Count
            For Each concurso As ConcursoPublicoEfetivo In tempList
                ' Each hit is copied into a fresh object. Municipality and entity come from CadSis
                ' globals rather than from the query, so every database row carries the currently
                ' selected entity.
                Dim concursoGrid As New ConcursoPublicoEfetivo
                concursoGrid.Image = My.Resources.warning
                concursoGrid.Municipio = CadSis.CodMunicipio
                concursoGrid.Entidade = CadSis.CodEntidade
                concursoGrid.EntidadeDescricao = CadSis.NomeEntidade
                concursoGrid.Id = concurso.Id
                concursoGrid.NumeroProcessoSelecao = concurso.NumeroProcessoSelecao
                concursoGrid.AnoProcessoSelecao = concurso.AnoProcessoSelecao
                ' The special-vacancy values become text with two decimals and a "." separator
                ' whatever the Windows locale. For example, 3 becomes "3.00" and 2.5 becomes
                ' "2.50". A value of Nothing converts to 0, giving "0.00".
                concursoGrid.VagasEspeciaisAfro = Convert.ToDecimal(concurso.VagasEspeciaisAfro).ToString("0.00", CultureInfo.InvariantCulture)
                concursoGrid.VagasEspeciaisDef = Convert.ToDecimal(concurso.VagasEspeciaisDef).ToString("0.00", CultureInfo.InvariantCulture)
                concursoGrid.CodigoFatorArredondamento = concurso.CodigoFatorArredondamento
                concursoGrid.AnoPrazoValidadeInic = concurso.AnoPrazoValidadeInic
                concursoGrid.MesPrazoValidadeInic = concurso.MesPrazoValidadeInic
                concursoGrid.DiaPrazoValidadeInic = concurso.DiaPrazoValidadeInic
                concursoGrid.AnoPrazoPrevistoPror = concurso.AnoPrazoPrevistoPror
                concursoGrid.MesPrazoPrevistoPror = concurso.MesPrazoPrevistoPror
                concursoGrid.DiaPrazoPrevistoPror = concurso.DiaPrazoPrevistoPror
                ' Formatting to a short date and converting back drops the time of day while
                ' keeping the day. Both steps use the current culture, so the round trip is
                ' consistent. Null dates are skipped and leave the property at its default.
                If concurso.DataPublicacaoEdital.HasValue Then
                    concursoGrid.DataPublicacaoEdital = CType(concurso.DataPublicacaoEdital.Value.ToShortDateString(), Date)
                End If
                concursoGrid.MeioPublicacaoEdital = concurso.MeioPublicacaoEdital
                concursoGrid.PermiteAtribPontoTitulo = concurso.PermiteAtribPontoTitulo
                concursoGrid.CodigoCargo = concurso.CodigoCargo
                concursoGrid.NumVagasCargoFuncao = concurso.NumVagasCargoFuncao
                If concurso.DataPublicacaoListaClassificacao.HasValue Then
                    concursoGrid.DataPublicacaoListaClassificacao = CType(concurso.DataPublicacaoListaClassificacao.Value.ToShortDateString(), Date)
                End If
                If concurso.DataAtoHomologacaoConcurso.HasValue Then
                    concursoGrid.DataAtoHomologacaoConcurso = CType(concurso.DataAtoHomologacaoConcurso.Value.ToShortDateString(), Date)
                End If
                If concurso.DataValidadeInicial.HasValue Then
                    concursoGrid.DataValidadeInicial = CType(concurso.DataValidadeInicial.Value.ToShortDateString(), Date)
                End If
                If concurso.DataPublicacaoHomologacao.HasValue Then
                    concursoGrid.DataPublicacaoHomologacao = CType(concurso.DataPublicacaoHomologacao.Value.ToShortDateString(), Date)
                End If
                ' The responsible person's CPF and post, and the classified candidate's data, are
                ' copied unchanged. Validation of these values happens only when the XML is
                ' generated.
                concursoGrid.CpfResponsavelHomologacao = concurso.CpfResponsavelHomologacao
                concursoGrid.CodigoCargoResponsavelHomologacao = concurso.CodigoCargoResponsavelHomologacao
                concursoGrid.CpfClassificado = concurso.CpfClassificado
                concursoGrid.NomeClassificado = concurso.NomeClassificado
                concursoGrid.OrdemClassificacao = concurso.OrdemClassificacao
                concursoGrid.CodigoTipoGrupoEspecial = concurso.CodigoTipoGrupoEspecial
                concursoGrid.AnodtPrazoProrrogValidade = concurso.AnodtPrazoProrrogValidade
                concursoGrid.MesdtPrazoProrrogValidade = concurso.MesdtPrazoProrrogValidade
                concursoGrid.DiadtPrazoProrrogValidade = concurso.DiadtPrazoProrrogValidade
                If concurso.DtPublicProrrogConcurso.HasValue Then
                    concursoGrid.DtPublicProrrogConcurso = CType(concurso.DtPublicProrrogConcurso.Value.ToShortDateString(), Date)
                End If
                concursoGrid.Image = My.Resources.warning
                ' Pendente is the one status the XML export selects, so only rows created in this
                ' loop can be exported.
                concursoGrid.Status = EnumHelper.Status.Pendente
                concursoGrid.StatusDescricao = EnumHelper.Status.Pendente.ToString
                ' Adds to the caller's list as it goes, so if a later row throws, the rows already
                ' added remain in the caller's list even though Nothing is returned.
                concursoPublicoEfetivoList.Add(concursoGrid)
                concursoGrid = New ConcursoPublicoEfetivo
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next
            Return concursoPublicoEfetivoList
        Catch ex As Exception
            ' Shares its message text with VerificaErro. The user cannot tell from the dialog
            ' which of the two steps failed.
            MsgBox("Erro ao Verificar registros de Concurso Público Efetivo. Favor informar a EldeVan!", MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function

    Public Shared Sub ArrumaGrid(concursoPublicoEfetivoList As List(Of ConcursoPublicoEfetivo))
        ' Clearing the columns and the old data source first makes the grid regenerate its columns
        ' from ConcursoPublicoEfetivo, instead of keeping columns from an earlier binding.
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()
        ' Binds a sorted copy, so the caller's list order is untouched. Rows appear grouped by the
        ' numeric order of their EnumHelper.Status values.
        MdiPrincipal.CSVGridControl.DataSource = concursoPublicoEfetivoList.OrderBy(Function(x) x.Status).ToList()

        ' The status icon column is a narrow, fixed, caption-less column. Editing, grouping,
        ' searching, moving, hiding, resizing, sorting and filtering are all locked, so it always
        ' sits first at 25 pixels.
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

        ' Identifier and entity columns are hidden but stay bound. The data remains on each row
        ' for the export while the user sees only the competition details.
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

        ' Visible columns get readable captions and widths. AllowEdit is False on every configured
        ' column, so the grid is display-only and rows can be changed only through the readers
        ' above.
        MdiPrincipal.CSVGridView.Columns("NumeroProcessoSelecao").Caption = "Número Processo"
        MdiPrincipal.CSVGridView.Columns("NumeroProcessoSelecao").Width = 100
        MdiPrincipal.CSVGridView.Columns("NumeroProcessoSelecao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NumeroProcessoSelecao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("AnoProcessoSelecao").Caption = "Ano Processo"
        MdiPrincipal.CSVGridView.Columns("AnoProcessoSelecao").Width = 100
        MdiPrincipal.CSVGridView.Columns("AnoProcessoSelecao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("AnoProcessoSelecao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisAfro").Caption = "Vagas Especiais Afro"
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisAfro").Width = 140
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisAfro").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisAfro").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisDef").Caption = "Vagas Especiais Def"
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisDef").Width = 140
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisDef").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("VagasEspeciaisDef").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoFatorArredondamento").Caption = "Fator Arredondamento"
        MdiPrincipal.CSVGridView.Columns("CodigoFatorArredondamento").Width = 130
        MdiPrincipal.CSVGridView.Columns("CodigoFatorArredondamento").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoFatorArredondamento").OptionsColumn.AllowMove = False

        ' The year, month and day components of the validity periods are hidden. They are checked
        ' and printed only when the XML is built.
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

        ' These dtPrazo-suffixed columns, along with DataAdmissao, CodigoEntidadePrevista and the
        ' other hidden names below, are never filled by LerCSV or LerBase in this class. They are
        ' hidden to keep the grid focused.
        MdiPrincipal.CSVGridView.Columns("AnoPrazoValidadeInicdtPrazo").Caption = ""
        MdiPrincipal.CSVGridView.Columns("AnoPrazoValidadeInicdtPrazo").Width = 100
        MdiPrincipal.CSVGridView.Columns("AnoPrazoValidadeInicdtPrazo").Visible = False
        MdiPrincipal.CSVGridView.Columns("AnoPrazoValidadeInicdtPrazo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("AnoPrazoValidadeInicdtPrazo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("MesPrazoValidadeInicdtPrazo").Caption = ""
        MdiPrincipal.CSVGridView.Columns("MesPrazoValidadeInicdtPrazo").Width = 100
        MdiPrincipal.CSVGridView.Columns("MesPrazoValidadeInicdtPrazo").Visible = False
        MdiPrincipal.CSVGridView.Columns("MesPrazoValidadeInicdtPrazo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("MesPrazoValidadeInicdtPrazo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DiaPrazoValidadeInicdtPrazo").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DiaPrazoValidadeInicdtPrazo").Width = 100
        MdiPrincipal.CSVGridView.Columns("DiaPrazoValidadeInicdtPrazo").Visible = False
        MdiPrincipal.CSVGridView.Columns("DiaPrazoValidadeInicdtPrazo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DiaPrazoValidadeInicdtPrazo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataPublicacaoEdital").Caption = "Data Publicação "
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoEdital").Width = 100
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

        MdiPrincipal.CSVGridView.Columns("DataPublicacaoListaClassificacao").Caption = "Data Publicação Classificação"
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoListaClassificacao").Width = 150
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoListaClassificacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoListaClassificacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataAtoHomologacaoConcurso").Caption = "Data Homologação Concurso"
        MdiPrincipal.CSVGridView.Columns("DataAtoHomologacaoConcurso").Width = 150
        MdiPrincipal.CSVGridView.Columns("DataAtoHomologacaoConcurso").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataAtoHomologacaoConcurso").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataValidadeInicial").Caption = "Data Validade Inicial"
        MdiPrincipal.CSVGridView.Columns("DataValidadeInicial").Width = 130
        MdiPrincipal.CSVGridView.Columns("DataValidadeInicial").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataValidadeInicial").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataPublicacaoHomologacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoHomologacao").Width = 150
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoHomologacao").Visible = False
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoHomologacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataPublicacaoHomologacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoCargo").Caption = "Código Cargo"
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CpfResponsavelHomologacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelHomologacao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelHomologacao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelHomologacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelHomologacao").OptionsColumn.AllowMove = False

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

        MdiPrincipal.CSVGridView.Columns("NumeroProcesso").Caption = ""
        MdiPrincipal.CSVGridView.Columns("NumeroProcesso").Width = 100
        MdiPrincipal.CSVGridView.Columns("NumeroProcesso").Visible = False
        MdiPrincipal.CSVGridView.Columns("NumeroProcesso").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NumeroProcesso").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("AnoProcesso").Caption = ""
        MdiPrincipal.CSVGridView.Columns("AnoProcesso").Width = 100
        MdiPrincipal.CSVGridView.Columns("AnoProcesso").Visible = False
        MdiPrincipal.CSVGridView.Columns("AnoProcesso").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("AnoProcesso").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CpfClassificado").Caption = "CPF Classificado"
        MdiPrincipal.CSVGridView.Columns("CpfClassificado").Width = 100
        MdiPrincipal.CSVGridView.Columns("CpfClassificado").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CpfClassificado").OptionsColumn.AllowMove = False

        ' CpfAdmitido gets a caption but is hidden. Setting Visible to True is enough to show it
        ' with that caption.
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").Caption = "CPF Admitido"
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").Width = 100
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").Visible = False
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CpfResponsavelAdmissao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelAdmissao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelAdmissao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelAdmissao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CpfResponsavelAdmissao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("NomeClassificado").Caption = "Nome Classificado"
        MdiPrincipal.CSVGridView.Columns("NomeClassificado").Width = 200
        MdiPrincipal.CSVGridView.Columns("NomeClassificado").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NomeClassificado").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("OrdemClassificacao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("OrdemClassificacao").Width = 100
        MdiPrincipal.CSVGridView.Columns("OrdemClassificacao").Visible = False
        MdiPrincipal.CSVGridView.Columns("OrdemClassificacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("OrdemClassificacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoTipoGrupoEspecial").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoTipoGrupoEspecial").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoTipoGrupoEspecial").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoTipoGrupoEspecial").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoTipoGrupoEspecial").OptionsColumn.AllowMove = False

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

        ' Status and its text are hidden because the Image column already shows each row's status
        ' as an icon.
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
    ''' Replaces CadSis.dtInconsistentes (Numero, Ano, Tipo, DataP, DataV) and CadSis.dtErro
    ''' (Codigo, Descricao, Erro) with new empty untyped tables. Rows from any earlier run are
    ''' discarded. It returns True once both exist and False, after a message, if creating them
    ''' fails.
    ''' </summary>
    Public Function VerificaErro(concursoPublicoEfetivoList As List(Of ConcursoPublicoEfetivo)) As Boolean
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
            MsgBox("Erro ao Verificar registros de Concurso Público Efetivo. Favor informar a EldeVan!", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Exports the Pendente rows of exactly one competition. It validates the general data first,
    ''' then emits the header, the cargo list, one classification block per cargo with candidates,
    ''' and an optional extension block. Every rule failure throws an Exception whose text is shown
    ''' by the final Catch. A failure before the write step leaves no file; a failure after it
    ''' leaves the written file in place.
    ''' </summary>
    Public Shared Sub ConcursoPublicoEfetivoXML(concursoPublicoEfetivoList As List(Of ConcursoPublicoEfetivo))
        Try
            ' Null entries are tolerated, and only Pendente rows count. CSV rows, which are
            ' Enviado or Inconsistente, can never trigger an export.
            Dim entExporta = concursoPublicoEfetivoList.
            Where(Function(x) x IsNot Nothing AndAlso x.Status = EnumHelper.Status.Pendente).
            ToList()

            ' With nothing pending, the user is told so and no file or folder is touched.
            If entExporta.Count = 0 Then
                MsgBox("Não existem dados pendentes para gerar o XML.", MsgBoxStyle.Information)
                Return
            End If

            '========== 1. Recupera dados ==========
            Dim concursos = entExporta.Select(Function(x)
                                                  Return x.Id
                                              End Function).Distinct().ToList()

            ' The file format allows a single competition. Pending Ids 7, 7 and 9 reduce to {7,
            ' 9}, a count of 2, which aborts with that count in the message.
            If concursos.Count > 1 Then
                Throw New Exception("Foram encontrados dados de mais de um concurso pendente." & vbCrLf & vbCrLf &
                "O XML permite somente um concurso por arquivo." & vbCrLf & vbCrLf &
                "Quantidade encontrada: " & concursos.Count.ToString())
            End If

            Dim concursoSelecionadoId As Integer = concursos.First()
            ' Takes every row with the chosen Id from the whole list, whatever its status. The
            ' first of them supplies all competition-level fields, which the query repeats
            ' identically on each row of the same Concurso.
            Dim itensConcurso = concursoPublicoEfetivoList.Where(Function(x) x IsNot Nothing AndAlso x.Id = concursoSelecionadoId).ToList()
            Dim dadosGerais = itensConcurso.FirstOrDefault()

            If dadosGerais Is Nothing Then
                Throw New Exception("Não foi possível localizar os dados do concurso público.")
            End If

            '========== 2. Validações dos dados gerais ==========
            Dim numeroProcessoSelecao = Convert.ToString(dadosGerais.NumeroProcessoSelecao).Trim()
            If String.IsNullOrWhiteSpace(numeroProcessoSelecao) Then
                Throw New Exception("O número do processo de seleção não foi informado.")
            End If

            Dim anoProcessoSelecao As Integer
            ' The selection year must parse as an integer greater than zero. A value of Nothing
            ' becomes an empty string, fails the parse and aborts.
            If Not Integer.TryParse(Convert.ToString(dadosGerais.AnoProcessoSelecao), anoProcessoSelecao) OrElse anoProcessoSelecao <= 0 Then
                Throw New Exception("O ano do processo de seleção é inválido." & vbCrLf &
                                    "Valor informado: " & Convert.ToString(dadosGerais.AnoProcessoSelecao))
            End If

            Dim anoPrazoValidadeInic As Integer
            ' Each initial-validity component must parse and be non-negative, and the next check
            ' rejects all three being zero. For example, 2/0/0 passes, while 0/0/0 or a month of
            ' -1 aborts.
            If Not Integer.TryParse(Convert.ToString(dadosGerais.AnoPrazoValidadeInic), anoPrazoValidadeInic) OrElse anoPrazoValidadeInic < 0 Then
                Throw New Exception("O ano do prazo de validade inicial é inválido.")
            End If

            Dim mesPrazoValidadeInic As Integer
            If Not Integer.TryParse(Convert.ToString(dadosGerais.MesPrazoValidadeInic), mesPrazoValidadeInic) OrElse mesPrazoValidadeInic < 0 Then
                Throw New Exception("O mês do prazo de validade inicial é inválido.")
            End If

            Dim diaPrazoValidadeInic As Integer
            If Not Integer.TryParse(Convert.ToString(dadosGerais.DiaPrazoValidadeInic), diaPrazoValidadeInic) OrElse diaPrazoValidadeInic < 0 Then
                Throw New Exception("O dia do prazo de validade inicial é inválido.")
            End If

            If anoPrazoValidadeInic = 0 AndAlso mesPrazoValidadeInic = 0 AndAlso diaPrazoValidadeInic = 0 Then
                Throw New Exception("O prazo de validade inicial não foi informado.")
            End If
            Dim anoPrazoPrevistoPror As Integer
            Dim mesPrazoPrevistoPror As Integer
            Dim diaPrazoPrevistoPror As Integer
            ' A failed parse leaves the component at 0, so text that is not a number is treated
            ' the same as an absent extension period.
            Integer.TryParse(Convert.ToString(dadosGerais.AnoPrazoPrevistoPror), anoPrazoPrevistoPror)
            Integer.TryParse(Convert.ToString(dadosGerais.MesPrazoPrevistoPror), mesPrazoPrevistoPror)
            Integer.TryParse(Convert.ToString(dadosGerais.DiaPrazoPrevistoPror), diaPrazoPrevistoPror)

            ' The planned extension counts as present when any component is positive. Negatives
            ' are rejected only alongside a positive part: 1/-1/0 aborts, but 0/0/-5 is treated as
            ' absent and simply omitted. Month is capped at 11 and day at 30.
            Dim prazoPrevistoProrrogacaoPreenchido = (anoPrazoPrevistoPror > 0 OrElse mesPrazoPrevistoPror > 0 OrElse diaPrazoPrevistoPror > 0)
            If prazoPrevistoProrrogacaoPreenchido Then
                If anoPrazoPrevistoPror < 0 OrElse mesPrazoPrevistoPror < 0 OrElse diaPrazoPrevistoPror < 0 Then
                    Throw New Exception("O prazo previsto de prorrogação possui valores inválidos.")
                ElseIf mesPrazoPrevistoPror > 11 Then
                    Throw New Exception("O mês do prazo previsto de prorrogação não pode ser maior que 11.")
                ElseIf diaPrazoPrevistoPror > 30 Then
                    Throw New Exception("O dia do prazo previsto de prorrogação não pode ser maior que 30.")
                End If
            End If
            Dim dataPublicacaoEdital = Convert.ToString(dadosGerais.DataPublicacaoEdital).Trim()
            Dim meioPublicacaoEdital = Convert.ToString(dadosGerais.MeioPublicacaoEdital).Trim()
            ' The edital block is optional, but once either its date or its medium is present,
            ' both become mandatory. A parseable date plus a medium of at most 255 characters is
            ' required.
            Dim editalPreenchido = Not String.IsNullOrWhiteSpace(dataPublicacaoEdital) OrElse Not String.IsNullOrWhiteSpace(meioPublicacaoEdital)
            Dim dataPublicacaoEditalConvertida As Date

            If editalPreenchido Then
                If Not Date.TryParse(dataPublicacaoEdital, dataPublicacaoEditalConvertida) Then
                    Throw New Exception("A data de publicação do edital é inválida." & vbCrLf &
                                        "Valor informado: " & dataPublicacaoEdital)
                End If
                If String.IsNullOrWhiteSpace(meioPublicacaoEdital) Then
                    Throw New Exception("O meio de publicação do edital não foi informado.")
                End If
                If meioPublicacaoEdital.Length > 255 Then
                    Throw New Exception("O meio de publicação do edital ultrapassa 255 caracteres.")
                End If
            End If
            '========== 3. Agrupa Cargos ==========
            Dim cargosAgrupados =
                        itensConcurso.
                        Where(Function(x)
                                  ' Rows with a blank cargo code are dropped, and the rest are
                                  ' grouped by trimmed code, keeping the first row of each group.
                                  ' Codes "12", "12 " and "15" give two cargos. The surviving
                                  ' row's permission and vacancy values stand for the whole cargo.
                                  Return Not String.IsNullOrWhiteSpace(Convert.ToString(x.CodigoCargo))
                              End Function).
                        GroupBy(Function(x)
                                    Return Convert.ToString(x.CodigoCargo).Trim()
                                End Function).
                        Select(Function(g)
                                   Return g.First()
                               End Function).ToList()

            ' At least one cargo is required. A competition whose rows all lack a cargo code is
            ' rejected before any XML is built.
            If cargosAgrupados.Count = 0 Then
                Throw New Exception("Nenhum cargo foi informado para o concurso.")
            End If
            '========== 4. Gera XML ==========

            Dim classificadosComCpfValido = itensConcurso.
                                       Where(Function(x)
                                                 ' A candidate counts when the row has a cargo and
                                                 ' its CPF holds at least one digit after punctuation
                                                 ' is stripped. The full 11-digit rule is enforced
                                                 ' later, while writing each candidate.
                                                 Return Not String.IsNullOrWhiteSpace(Convert.ToString(x.CodigoCargo)) AndAlso
                                                    Not String.IsNullOrWhiteSpace(SomenteNumeros(Convert.ToString(x.CpfClassificado)))
                                             End Function).
                                       ToList()

            ' Counts distinct cargo-plus-CPF pairs, which is also the number of candidates
            ' written. Cargo 12 with CPFs A, A and B plus cargo 15 with A gives 3. The count sizes
            ' the progress bar.
            Dim quantidadeClassificados =
                        classificadosComCpfValido.
                        GroupBy(Function(x)
                                    Return Convert.ToString(x.CodigoCargo).Trim() & "|" & SomenteNumeros(Convert.ToString(x.CpfClassificado))
                                End Function).
                        Count()
            Dim builder As New StringBuilder

            ' The name carries only today's date, so a second export on the same day overwrites
            ' the earlier file in the same folder.
            Dim nomeArquivo = "ConcursoPublicoEfetivoXML-" & Date.Today.ToString("dd-MM-yyyy") & ".xml"
            ' The folder nests the Audesp base path from CadSis.CaminhoB, the entity name and the
            ' year. CadSis.VerificaCaminho receives it before any file is opened there.
            Dim caminhoPasta = CadSis.CaminhoB & "\Audesp\" & CadSis.NomeEntidade & "\ConcursoPublicoEfetivo\" & CadSis.Ano & "\"

            CadSis.VerificaCaminho(caminhoPasta)

            Dim caminhoArquivo = Path.Combine(caminhoPasta, nomeArquivo)
            With MdiPrincipal

                .lblTexto.Text = "Gerando XML de Concurso Público Efetivo..."
                .BarraCarregamento.EditValue = 0
                .BarraCarregamento.Properties.Maximum = Math.Max(quantidadeClassificados, 1)

                '========== Descritor ==========
                builder.AppendLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")
                ' The prolog declares ISO-8859-1, the same encoding the StreamWriter uses below.
                ' The two must stay in step or readers will misdecode accented text.
                builder.AppendLine("<cpe:ConcursoPublicoEfetivo ")
                builder.AppendLine("    xmlns:cpe=""http://www.tce.sp.gov.br/audesp/xml/concursopublicoefetivo""")
                builder.AppendLine("    xmlns:lcl=""http://www.tce.sp.gov.br/audesp/xml/listaclassificacao""")
                builder.AppendLine("    xmlns:pro=""http://www.tce.sp.gov.br/audesp/xml/prazoprorrogacao""")
                builder.AppendLine("    xmlns:gen=""http://www.tce.sp.gov.br/audesp/xml/generico""")
                builder.AppendLine("    xmlns:ap=""http://www.tce.sp.gov.br/audesp/xml/atospessoal""")
                builder.AppendLine("    xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""")
                ' The schema file name embeds CadSis.Ano, the same year used for the local XSD
                ' path checked after writing.
                builder.AppendLine("    xsi:schemaLocation=""http://www.tce.sp.gov.br/audesp/xml/concursopublicoefetivo ../processoselecao/AUDESP_CONCURSO_PUBLICO_EFETIVO_" & CadSis.Ano & "_A.XSD"">")
                builder.AppendLine("    <cpe:Descritor>")
                builder.AppendLine("        <gen:AnoExercicio>" & CadSis.Ano & "</gen:AnoExercicio>")
                builder.AppendLine("        <gen:TipoDocumento>Concurso Público Efetivo</gen:TipoDocumento>")
                ' Free-text values pass through EscaparXML, while integers and formatted dates are
                ' inserted directly because they cannot contain markup characters.
                builder.AppendLine("        <gen:Entidade>" & EscaparXML(Convert.ToString(CadSis.CodEntidade).Trim()) & "</gen:Entidade>")
                ' The municipality code is left-padded to four digits, so "35" becomes "0035".
                ' Longer codes are written unchanged.
                builder.AppendLine("        <gen:Municipio>" & Convert.ToString(CadSis.CodMunicipio).Trim().PadLeft(4, "0"c) & "</gen:Municipio>")
                builder.AppendLine("        <gen:DataCriacaoXML>" & Now.ToString("yyyy-MM-dd") & "</gen:DataCriacaoXML>")
                builder.AppendLine("    </cpe:Descritor>")
                builder.AppendLine("   <cpe:IdentificacaoConcursoPublicoEfetivo>")
                builder.AppendLine("       <ap:numeroProcessoSelecao>" & EscaparXML(numeroProcessoSelecao) & "</ap:numeroProcessoSelecao>")
                builder.AppendLine("       <ap:anoProcessoSelecao>" & anoProcessoSelecao & "</ap:anoProcessoSelecao>")
                builder.AppendLine("   </cpe:IdentificacaoConcursoPublicoEfetivo>")
                builder.AppendLine("   <cpe:DadosConcursoPublicoEfetivo>")

                builder.AppendLine("       <cpe:prazoValidadeInicial>")
                builder.AppendLine("           <ap:anoPrazo>" & anoPrazoValidadeInic & "</ap:anoPrazo>")
                builder.AppendLine("           <ap:mesPrazo>" & mesPrazoValidadeInic & "</ap:mesPrazo>")
                builder.AppendLine("           <ap:diaPrazo>" & diaPrazoValidadeInic & "</ap:diaPrazo>")
                builder.AppendLine("       </cpe:prazoValidadeInicial>")

                ' The planned-extension and edital blocks appear only when the checks above found
                ' them filled. This keeps absent optional data out of the file instead of writing
                ' zeros or empty tags.
                If prazoPrevistoProrrogacaoPreenchido Then
                    builder.AppendLine("        <cpe:prazoPrevistoProrrogacao>")
                    builder.AppendLine("            <ap:anoPrazo>" & anoPrazoPrevistoPror & "</ap:anoPrazo>")
                    builder.AppendLine("            <ap:mesPrazo>" & mesPrazoPrevistoPror & "</ap:mesPrazo>")
                    builder.AppendLine("            <ap:diaPrazo>" & diaPrazoPrevistoPror & "</ap:diaPrazo>")
                    builder.AppendLine("        </cpe:prazoPrevistoProrrogacao>")
                End If

                If editalPreenchido Then
                    builder.AppendLine("        <cpe:edital>")
                    ' dataPublicacaoEditalConvertida was only assigned when editalPreenchido is
                    ' True, which is also the only case in which it is read here.
                    builder.AppendLine("            <cpe:dataPublicacaoEdital>" & dataPublicacaoEditalConvertida.ToString("yyyy-MM-dd") & "</cpe:dataPublicacaoEdital>")
                    builder.AppendLine("            <cpe:meioPublicacaoEdital>" & EscaparXML(meioPublicacaoEdital) & "</cpe:meioPublicacaoEdital>")
                    builder.AppendLine("        </cpe:edital>")
                End If
                builder.AppendLine("   </cpe:DadosConcursoPublicoEfetivo>")
                builder.AppendLine("       <cpe:ListaCargos>")

                ' Writes one Cargo element per grouped code, in first-appearance order. Every
                ' cargo reuses the CadSis entity and municipality as the planned entity.
                For Each cargo In cargosAgrupados

                    Dim codigoCargo = Convert.ToString(cargo.CodigoCargo).Trim()
                    If String.IsNullOrWhiteSpace(codigoCargo) Then
                        Throw New Exception("Foi encontrado um cargo sem código.")
                    End If

                    ' The permission value is required but is written as found, escaped and
                    ' trimmed, with no mapping to a fixed set of values.
                    Dim permitiaAtribPontoTitulo = Convert.ToString(cargo.PermiteAtribPontoTitulo).Trim()
                    If String.IsNullOrWhiteSpace(permitiaAtribPontoTitulo) Then
                        Throw New Exception("Não foi informado se o cargo permite atribuição de pontos por título." & vbCrLf &
                                        "Cargo: " & codigoCargo)
                    End If

                    Dim numVagas As Integer
                    ' The vacancy count must parse as a non-negative integer, so 0 is accepted. An
                    ' empty value aborts with the cargo code and the raw value in the message.
                    If Not Integer.TryParse(Convert.ToString(cargo.NumVagasCargoFuncao), numVagas) OrElse numVagas < 0 Then
                        Throw New Exception("A quantidade de vagas do cargo é inválida." & vbCrLf &
                                        "Cargo: " & codigoCargo & vbCrLf &
                                        "Quantidade informada: " & Convert.ToString(cargo.NumVagasCargoFuncao))
                    End If

                    builder.AppendLine("        <cpe:Cargo>")
                    builder.AppendLine("            <cpe:CargoEdital>")
                    builder.AppendLine("                <ap:EntidadePrevista>")
                    builder.AppendLine("                    <ap:CodigoEntidadePrevista>" & EscaparXML(Convert.ToString(CadSis.CodEntidade).Trim()) & "</ap:CodigoEntidadePrevista>")
                    builder.AppendLine("                    <ap:CodigoMunicipioEntidadePrevista>" & Convert.ToString(CadSis.CodMunicipio).Trim().PadLeft(4, "0"c) & "</ap:CodigoMunicipioEntidadePrevista>")
                    builder.AppendLine("                </ap:EntidadePrevista>")
                    builder.AppendLine("                <ap:codigoCargo>" & EscaparXML(codigoCargo) & "</ap:codigoCargo>")
                    builder.AppendLine("            </cpe:CargoEdital>")
                    builder.AppendLine("            <cpe:permiteAtribPontoTitulo>" & EscaparXML(permitiaAtribPontoTitulo) & "</cpe:permiteAtribPontoTitulo>")
                    builder.AppendLine("            <cpe:numVagasCargoFuncao>" & numVagas & "</cpe:numVagasCargoFuncao>")
                    builder.AppendLine("        </cpe:Cargo>")
                Next
                builder.AppendLine("       </cpe:ListaCargos>")

                '========== Classificação ==========

                Dim cargosClassificacao = classificadosComCpfValido.
                                                         GroupBy(Function(x)
                                                                     Return Convert.ToString(x.CodigoCargo).Trim()
                                                                 End Function)


                ' Writes one Classificacao per cargo that has at least one candidate. Cargos
                ' without candidates appear only in ListaCargos. Homologation dates, the
                ' responsible CPF and the responsible post all come from the first row of each
                ' cargo's group.
                For Each grupo In cargosClassificacao

                    Dim cargoClassificacao = grupo.First()
                    Dim codigoCargoClassificado =
                    Convert.ToString(cargoClassificacao.CodigoCargo).Trim()

                    Dim dataAtoHomologacao As Date
                    ' The homologation act date and the initial validity date are mandatory for
                    ' each classified cargo. A null value converts to an empty string, fails
                    ' TryParse and aborts with the cargo code.
                    If Not Date.TryParse(Convert.ToString(cargoClassificacao.DataAtoHomologacaoConcurso), dataAtoHomologacao) Then
                        Throw New Exception("A data do ato de homologação é inválida." & vbCrLf &
                                        "Cargo: " & codigoCargoClassificado)
                    End If

                    Dim dataValidadeInicial As Date
                    If Not Date.TryParse(Convert.ToString(cargoClassificacao.DataValidadeInicial), dataValidadeInicial) Then
                        Throw New Exception("A data de validade inicial é inválida." & vbCrLf &
                                        "Cargo: " & codigoCargoClassificado)
                    End If

                    Dim dataPublicacaoListaClassificacao As Date
                    ' The list-publication and homologation-publication dates are optional. They
                    ' are emitted only when they parse and lie after Date.MinValue, so a default
                    ' date value is treated as absent.
                    Dim existeDataListaClassificacao = Date.TryParse(Convert.ToString(cargoClassificacao.DataPublicacaoListaClassificacao), dataPublicacaoListaClassificacao) AndAlso dataPublicacaoListaClassificacao > Date.MinValue

                    Dim dataPublicacaoHomologacao As Date
                    Dim existeDataPublicacaoHomologacao = Date.TryParse(Convert.ToString(cargoClassificacao.DataPublicacaoHomologacao), dataPublicacaoHomologacao) AndAlso dataPublicacaoHomologacao > Date.MinValue

                    ' Punctuation is stripped and exactly 11 digits are required, so
                    ' "123.456.789-09" passes as "12345678909" while a 10-digit value aborts.
                    Dim cpfResponsavelHomologacao = SomenteNumeros(Convert.ToString(cargoClassificacao.CpfResponsavelHomologacao))
                    If cpfResponsavelHomologacao.Length <> 11 Then
                        Throw New Exception("O CPF do responsável pela homologação é inválido." & vbCrLf &
                                        "Cargo: " & codigoCargoClassificado & vbCrLf &
                                        "CPF informado: " & cpfResponsavelHomologacao)
                    End If

                    ' The responsible person's post comes from the AFPAI07 subquery. When no
                    ' active record matches, it stays empty and the export stops here.
                    Dim codigoCargoResponsavelHomologacao = Convert.ToString(cargoClassificacao.CodigoCargoResponsavelHomologacao).Trim()
                    If String.IsNullOrWhiteSpace(codigoCargoResponsavelHomologacao) Then
                        Throw New Exception("O código do cargo do responsável pela homologação não foi informado." & vbCrLf &
                                        "Cargo classificado: " & codigoCargoClassificado)
                    End If

                    builder.AppendLine("    <cpe:Classificacao>")
                    builder.AppendLine("        <cpe:DadosClassificacao>")
                    builder.AppendLine("            <lcl:CargoFuncaoEdital>")
                    builder.AppendLine("                <ap:EntidadePrevista>")
                    builder.AppendLine("                    <ap:CodigoEntidadePrevista>" & EscaparXML(Convert.ToString(CadSis.CodEntidade).Trim()) & "</ap:CodigoEntidadePrevista>")
                    builder.AppendLine("                    <ap:CodigoMunicipioEntidadePrevista>" & Convert.ToString(CadSis.CodMunicipio).Trim().PadLeft(4, "0"c) & "</ap:CodigoMunicipioEntidadePrevista>")
                    builder.AppendLine("                </ap:EntidadePrevista>")
                    builder.AppendLine("                <ap:codigoCargo>" & EscaparXML(codigoCargoClassificado) & "</ap:codigoCargo>")
                    builder.AppendLine("            </lcl:CargoFuncaoEdital>")
                    If existeDataListaClassificacao Then
                        builder.AppendLine("            <lcl:dataPublicacaoListaClassificacao>" & dataPublicacaoListaClassificacao.ToString("yyyy-MM-dd") & "</lcl:dataPublicacaoListaClassificacao>")
                    End If
                    builder.AppendLine("            <lcl:dataAtoHomologacaoConcurso>" & dataAtoHomologacao.ToString("yyyy-MM-dd") & "</lcl:dataAtoHomologacaoConcurso>")
                    builder.AppendLine("            <lcl:dataValidadeInicial>" & dataValidadeInicial.ToString("yyyy-MM-dd") & "</lcl:dataValidadeInicial>")
                    If existeDataPublicacaoHomologacao Then
                        builder.AppendLine("            <lcl:dataPublicacaoHomologacao>" & dataPublicacaoHomologacao.ToString("yyyy-MM-dd") & "</lcl:dataPublicacaoHomologacao>")
                    End If
                    builder.AppendLine("            <lcl:cpfResponsavelHomologacao Tipo=""02"">")
                    builder.AppendLine("                <gen:Numero>" & cpfResponsavelHomologacao & "</gen:Numero>")
                    builder.AppendLine("            </lcl:cpfResponsavelHomologacao>")
                    builder.AppendLine("            <lcl:codigoCargoResponsavelHomologacao>" & EscaparXML(codigoCargoResponsavelHomologacao) & "</lcl:codigoCargoResponsavelHomologacao>")
                    builder.AppendLine("        </cpe:DadosClassificacao>")
                    builder.AppendLine("        <cpe:Classificados>")

                    ' Within a cargo, candidates are deduplicated by CPF digits, keeping the first
                    ' row, and then sorted by OrdemClassificacao. The file therefore lists each
                    ' person once, in ranking order.
                    Dim classificadosOrdenados =
                    grupo.
                        GroupBy(Function(x)
                                    Return SomenteNumeros(Convert.ToString(x.CpfClassificado))
                                End Function).
                        Select(Function(g)
                                   Return g.First()
                               End Function).
                        OrderBy(Function(x)
                                    Return x.OrdemClassificacao
                                End Function).
                        ToList()

                    For Each classificado In classificadosOrdenados
                        Dim cpfClassificado = SomenteNumeros(Convert.ToString(classificado.CpfClassificado))
                        ' A CPF reaching this point has at least one digit, but anything other
                        ' than exactly 11 still aborts. "1234" gives "O CPF do classificado é
                        ' inválido".
                        If cpfClassificado.Length <> 11 Then
                            Throw New Exception("O CPF do classificado é inválido." & vbCrLf &
                                            "Cargo: " & codigoCargoClassificado & vbCrLf &
                                            "CPF informado: " & cpfClassificado)
                        End If

                        ' The candidate name is required and limited to 255 characters after
                        ' trimming. The limit is counted in characters, before XML escaping.
                        Dim nomeClassificado = Convert.ToString(classificado.NomeClassificado).Trim()

                        If String.IsNullOrWhiteSpace(nomeClassificado) Then
                            Throw New Exception("O nome do classificado não foi informado." & vbCrLf &
                                            "CPF: " & cpfClassificado)
                        End If
                        If nomeClassificado.Length > 255 Then
                            Throw New Exception("O nome do classificado ultrapassa 255 caracteres." & vbCrLf &
                                            "CPF: " & cpfClassificado)
                        End If
                        Dim ordemClassificacao As Integer
                        ' The ranking position must parse as an integer of 1 or more. A 0 or an
                        ' empty value aborts with the candidate's name.
                        If Not Integer.TryParse(Convert.ToString(classificado.OrdemClassificacao), ordemClassificacao) OrElse ordemClassificacao <= 0 Then
                            Throw New Exception("A ordem de classificação é inválida." & vbCrLf &
                                            "Classificado: " & nomeClassificado & vbCrLf &
                                            "Valor informado: " & Convert.ToString(classificado.OrdemClassificacao))
                        End If

                        builder.AppendLine("            <lcl:Classificado>")
                        builder.AppendLine("                <lcl:cpfClassificado Tipo=""02"">")
                        builder.AppendLine("                    <gen:Numero>" & cpfClassificado & "</gen:Numero>")
                        builder.AppendLine("                </lcl:cpfClassificado>")
                        builder.AppendLine("                <lcl:nomeClassificado>" & EscaparXML(nomeClassificado) & "</lcl:nomeClassificado>")
                        builder.AppendLine("                <lcl:ordemClassificacao>" & ordemClassificacao & "</lcl:ordemClassificacao>")
                        builder.AppendLine("            </lcl:Classificado>")
                        ' Advances once per candidate written, matching the
                        ' quantidadeClassificados maximum.
                        .BarraCarregamento.EditValue = CInt(.BarraCarregamento.EditValue) + 1

                    Next
                    builder.AppendLine("        </cpe:Classificados>")
                    builder.AppendLine("    </cpe:Classificacao>")

                Next

                Dim anodtPrazoProrrogValidade As Integer
                Dim mesdtPrazoProrrogValidade As Integer
                Dim diadtPrazoProrrogValidade As Integer
                ' The realised extension is read from the first row's C.ProrrogadoData
                ' differences. Unparsable parts become 0, and the same filled rule as the planned
                ' extension applies, without the month and day caps.
                Integer.TryParse(Convert.ToString(dadosGerais.AnodtPrazoProrrogValidade), anodtPrazoProrrogValidade)
                Integer.TryParse(Convert.ToString(dadosGerais.MesdtPrazoProrrogValidade), mesdtPrazoProrrogValidade)
                Integer.TryParse(Convert.ToString(dadosGerais.DiadtPrazoProrrogValidade), diadtPrazoProrrogValidade)

                Dim prazoProrrogacaoPreenchido = (anodtPrazoProrrogValidade > 0 OrElse mesdtPrazoProrrogValidade > 0 OrElse diadtPrazoProrrogValidade > 0)
                If prazoProrrogacaoPreenchido Then
                    If anodtPrazoProrrogValidade < 0 OrElse
                   mesdtPrazoProrrogValidade < 0 OrElse
                   diadtPrazoProrrogValidade < 0 Then
                        Throw New Exception("O prazo de prorrogação possui valores inválidos.")

                    End If
                    ' Written after all classifications. The publication date inside is optional
                    ' but must parse when present.
                    builder.AppendLine("    <cpe:PrazoProrrogacao>")
                    builder.AppendLine("        <pro:dtPrazoProrrogValidade>")
                    builder.AppendLine("            <ap:anoPrazo>" & anodtPrazoProrrogValidade & "</ap:anoPrazo>")
                    builder.AppendLine("            <ap:mesPrazo>" & mesdtPrazoProrrogValidade & "</ap:mesPrazo>")
                    builder.AppendLine("            <ap:diaPrazo>" & diadtPrazoProrrogValidade & "</ap:diaPrazo>")
                    builder.AppendLine("        </pro:dtPrazoProrrogValidade>")

                    Dim dtPublicProrrogConcurso =
                    Convert.ToString(dadosGerais.DtPublicProrrogConcurso).Trim()

                    If Not String.IsNullOrWhiteSpace(dtPublicProrrogConcurso) Then
                        Dim dataPublicacaoProrrogacao As Date

                        If Not Date.TryParse(dtPublicProrrogConcurso, dataPublicacaoProrrogacao) Then
                            Throw New Exception("A data de publicação da prorrogação do concurso é inválida." & vbCrLf &
                                            "Valor informado: " & dtPublicProrrogConcurso)
                        End If

                        builder.AppendLine("        <pro:dtPublicProrrogConcurso>" & dataPublicacaoProrrogacao.ToString("yyyy-MM-dd") & "</pro:dtPublicProrrogConcurso>")
                    End If

                    builder.AppendLine("    </cpe:PrazoProrrogacao>")

                End If

                builder.AppendLine("</cpe:ConcursoPublicoEfetivo>")
                ' With no candidates, the bar never moved, so it is set to its maximum of 1 to
                ' show completion.
                If quantidadeClassificados = 0 Then
                    .BarraCarregamento.EditValue = 1
                End If
                ' Overwrites any file of the same name. Characters outside ISO-8859-1 are written
                ' as "?" by the encoder's default replacement fallback.
                Using writer As New StreamWriter(caminhoArquivo, False, Encoding.GetEncoding("ISO-8859-1"))
                    writer.Write(builder.ToString())
                End Using
                ' Validation runs only when the year's XSD exists under the current Windows user's
                ' .coletor folder. CadSis.ValidaXML returns an empty string on success and message
                ' text otherwise, and either outcome is reported without deleting the file.
                If IO.File.Exists("C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\processoselecao\AUDESP_CONCURSO_PUBLICO_EFETIVO_" & CadSis.Ano & "_A.XSD") Then
                    Dim errosValidacao = CadSis.ValidaXML(caminhoArquivo, "C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\processoselecao\AUDESP_CONCURSO_PUBLICO_EFETIVO_" & CadSis.Ano & "_A.XSD")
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
                       "Favor verificar o campo 'Caminho XSD Coletor' na tela de Parâmetros AUDESP.", MsgBoxStyle.Exclamation)
                    .lblTexto.Text = "Arquivo XML gerado, mas não validado!"
                End If
                ' Opens the output folder in Explorer after every completed write, whether
                ' validation passed, failed or was skipped.
                Shell("explorer.exe """ & caminhoPasta & """", AppWinStyle.MaximizedFocus)
            End With
        Catch ex As Exception
            ' Shows the text of whichever rule exception was thrown, so each Throw above doubles
            ' as the user-facing explanation.
            MsgBox("Erro ao gerar o XML de Concurso Público Efetivo." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' Escapes the five XML special characters, replacing "&amp;" first so the entities produced
    ''' next are not escaped again. "A&amp;B&lt;C" becomes "A&amp;amp;B&amp;lt;C". Nothing or an
    ''' empty string yields an empty string.
    ''' </summary>
    Private Shared Function EscaparXML(valor As String) As String
        If String.IsNullOrEmpty(valor) Then Return String.Empty
        Return valor.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&apos;")
    End Function

    ''' <summary>
    ''' Keeps only the characters Char.IsDigit accepts, in order, so "123.456.789-09" becomes
    ''' "12345678909". Nothing or whitespace yields an empty string, which the CPF checks treat as
    ''' absent.
    ''' </summary>
    Private Shared Function SomenteNumeros(valor As String) As String
        If String.IsNullOrWhiteSpace(valor) Then Return String.Empty
        Return New String(valor.Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function

    ''' <summary>
    ''' Inserts one AtosNormativo record. Numero, Ano, TipoNorma, DataPublicacao and DataVigencia
    ''' are bound from concurso's public properties, and company, firm and user come from CadSis. It
    ''' returns False on any exception without showing a message, so the caller must report failures
    ''' itself.
    ''' </summary>
    Public Function Insert(concurso As ConcursoPublicoEfetivo) As Boolean
        Try
            Dim Tabela As String = ""
            ' The "/" in the pattern is replaced by the current culture's date separator, and the
            ' result is placed as a text literal in the DataHora column.
            Dim Data As String = Now.ToString("yyyy/MM/dd HH:mm:ss")
            Dim parametros As New DynamicParameters(concurso)
            parametros.Add("CodEmp", CadSis.CodEmp)
            parametros.Add("CodFirma", CadSis.CodFirma)
            parametros.Add("Usuario", CadSis.USUARIO)
            ' Descricao receives the Tabela string, and Maquina receives Environment.MachineName.
            ' Both are concatenated into the statement text instead of being bound as parameters.
            banco.Execute("INSERT INTO AtosNormativo " & _
                              "(CODEMP,CODFIRMA,Numero,Ano,Tipo,Descricao,DataPublicacao,DataVigencia,Usuario,Maquina,DataHora) " & _
                          "VALUES(@CodEmp,@CodFirma,@Numero,@Ano,@TipoNorma,'" & Tabela & "',@DataPublicacao,@DataVigencia,@Usuario, '" & Environment.MachineName & "', '" & Data & "')", parametros)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
