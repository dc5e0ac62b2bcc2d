' Builds the list of admission records shown in the main form's grid and turns the pending ones
' into an ISO-8859-1 XML document for the audit court. LerCSV reads the court's
' semicolon-separated CSV into items marked Enviado or Inconsistente. LerBase appends employees
' from the payroll tables as Pendente. ArrumaGrid binds the combined list to MdiPrincipal's grid,
' and AdmissaoEfetivosXML checks and writes only the Pendente items. Insert stores an admission
' link in TrabalhadorAdmissao, which LerBase's query joins back in. State is shared through CadSis
' (company, firm, year, month, entity, paths, counters and error tables) and through
' MdiPrincipal's progress bar, label and grid.
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml
Imports System.Xml.Linq
Imports Dapper

''' <summary>
''' Inherits Connection, whose banco member runs the Dapper queries in LerBase and Insert. Failures
''' show a message box and yield Nothing, False or an early return, with two exceptions: Insert
''' returns False without a message, and ArrumaGrid has no handler at all.
''' </summary>
Public Class AdmissaoEfetivosBusiness
    Inherits Connection
    ''' <summary>
    ''' Reads the file chosen in MdiPrincipal.OpenFileDialog1, which must already hold a file name,
    ''' and returns one item per data row. Only Municipio, EntidadeDescricao and the status fields
    ''' are set; the row's other fields are not copied. An unexpected failure shows a message and
    ''' returns Nothing instead of a partial list.
    ''' </summary>
    Public Function LerCSV() As List(Of AdmissaoEfetivos)
        Try
            Dim admissaoEfetivosList As New List(Of AdmissaoEfetivos)

            Dim fileCSV As New FileInfo(MdiPrincipal.OpenFileDialog1.FileName)

            ' Encoding.Default depends on the runtime (the ANSI code page on .NET Framework), and
            ' the header text compared below must decode to the same characters to be recognized.
            Dim MyReader As New TextFieldParser(fileCSV.FullName, System.Text.Encoding.Default)
            MyReader.TextFieldType = FieldType.Delimited
            ' Fields are split on semicolons, and a quoted field may contain semicolons without
            ' being split.
            MyReader.Delimiters = New String() {";"}
            MyReader.HasFieldsEnclosedInQuotes = True

            While Not MyReader.EndOfData
                ' A row that throws here is dropped without a message and the loop goes on with
                ' the next record. For example, a row with fewer than six fields makes
                ' currentRow(5) go out of range.
                Try
                    Dim currentRow As String()
                    currentRow = MyReader.ReadFields()

                    ' Skips the title row, the column header row whose first field is "Município",
                    ' and any row whose first field is empty.
                    If currentRow(0) <> "Cadastro de Admissão Efetivos" And
                       currentRow(0) <> "Município" And
                       currentRow(0) <> "" Then
                        Dim admissaoEfetivos = New AdmissaoEfetivos

                        admissaoEfetivos.Municipio = currentRow(0)
                        admissaoEfetivos.EntidadeDescricao = currentRow(1)

                        ' DoEvents lets the form repaint during long files, but it also lets
                        ' queued UI events run in the middle of the loop.
                        Application.DoEvents()

                        ' As in the other readers of the court's selection CSVs, the row is Enviado
                        ' when its sixth field is filled and Inconsistente when it is empty.
                        Dim enviado As Integer = If(currentRow(5) = "", 0, 1)
                        If enviado = 0 Then
                            admissaoEfetivos.Status = EnumHelper.Status.Inconsistente
                            admissaoEfetivos.StatusDescricao = EnumHelper.Status.Inconsistente.ToString
                            admissaoEfetivos.Image = My.Resources.cancel_blue
                            ' CadSis.Total counts the inconsistent rows; both branches add one (0
                            ' becomes 1, 3 becomes 4). Nothing in this method resets it.
                            If CadSis.Total = 0 Then
                                CadSis.Total = 1
                            Else
                                CadSis.Total = CadSis.Total + 1
                            End If
                        ElseIf enviado = 1 Then
                            admissaoEfetivos.Status = EnumHelper.Status.Enviado
                            admissaoEfetivos.StatusDescricao = EnumHelper.Status.Enviado.ToString
                            admissaoEfetivos.Image = My.Resources.ok
                        End If
                        admissaoEfetivosList.Add(admissaoEfetivos)

                        admissaoEfetivos = New AdmissaoEfetivos
                    End If
                Catch ex As Exception

                End Try

                ' The progress bar advances once per record read, including skipped header rows
                ' and rows dropped by the handler above, so a maximum equal to the record count
                ' ends exactly full.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            End While
            ' Closing releases the CSV file handle before the list is returned.
            MyReader.Close()

            Application.DoEvents()
            ' The loading indicator is hidden once parsing ends normally.
            MdiPrincipal.pbLoading.Visible = False

            Return admissaoEfetivosList
        Catch ex As Exception
            MsgBox("Erro ao Ler CSV de Admissão Efetivos. Favor informar a MILELOR Sistemas!", MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends one Pendente item per employee the query returns to the list it is given, and
    ''' returns that same list, so items passed in stay at the front. The sql argument is appended
    ''' right after the last WHERE condition, so it must be empty or continue the clause, for
    ''' example by starting with AND. Passing Nothing as the list fails at the first Add; that
    ''' failure, like any other, shows a message and returns Nothing.
    ''' </summary>
    Public Function LerBase(ByVal admissaoEfetivosList As List(Of AdmissaoEfetivos), ByVal sql As String) As List(Of AdmissaoEfetivos)

        Try
            ' AFPAI09 is joined to AFPAI07 on company, firm and CHAPA. TrabalhadorAdmissao and
            ' Concurso supply the selection process stored by Insert, and AFPAI06 supplies
            ' CodigoTCE for the same month and function code. Because WHERE requires
            ' A6.ExercicioAtividade = 1, rows with no matching AFPAI06 row drop out even though
            ' that join is LEFT. Only rows with ATIVID 0 and PensaoJudicial other than 'S' are
            ' kept. The responsible CPF comes from the ResponsavelInformacoesEletronica row with
            ' the highest Codigo, so it is the same for every row.
            Dim listaBase As List(Of AdmissaoEfetivos) = banco.Query(Of AdmissaoEfetivos)("" &
                                                    "SELECT DISTINCT " &
                                                    "A9.CHAPA AS Codigo, " &
                                                    "A9.NOME AS nomeAdmitido, " &
                                                    "A9.DTNASC AS DataNascimento, " &
                                                    "A9.PIS, " &
                                                    "A9.CPF AS cpfAdmitido, " &
                                                    "A9.RG, " &
                                                    "A6.CodigoTCE, " &
                                                    "A7.CGFUNCAO AS CodigoCargo, " &
                                                    "A7.FUNCDESCR AS FuncaoDescricao, " &
                                                    "A7.FuncaoComissao, " &
                                                    "A7.DescricaoFComissao AS FuncaoComissaoDescricao, " &
                                                    "A7.DTAADMISSAO AS DataAdmissao, " &
                                                    "CASE A7.ATIVID " &
                                                    "WHEN 0 THEN 'Ativo' " &
                                                    "WHEN 1 THEN 'Demitido' " &
                                                    "WHEN 2 THEN 'Afastado' " &
                                                    "WHEN 3 THEN 'Segurado' ELSE '' END AS Atividade, " &
                                                    "A6.ExercicioAtividade, " &
                                                    "T.IdConcurso, " &
                                                    " T.houveEntregaDeclaracaoBens, " &
                                                    "C.ANO AS anoProcessoSelecao, " &
                                                    "C.NUMERO AS numeroProcessoSelecao, " &
                                                    "C.DESCRICAO AS DescricaoConcurso, " &
                                                    "( SELECT TOP 1 CPF FROM ResponsavelInformacoesEletronica ORDER BY Codigo DESC ) AS cpfResponsavelAdmissao " &
                                                    "FROM " &
                                                    "AFPAI09 A9 " &
                                                    "INNER JOIN AFPAI07 A7 ON A9.CODEMP = A7.CODEMP " &
                                                    "AND A9.CODFIRMA = A7.CODFIRMA " &
                                                    "AND A9.CHAPA = A7.chapa " &
                                                    "LEFT JOIN TrabalhadorAdmissao T ON T.CODEMP = A7.CODEMP " &
                                                    "AND T.CODFIRMA = A7.CODFIRMA " &
                                                    "AND T.CHAPA = A7.CHAPA " &
                                                    "LEFT JOIN Concurso C ON C.ID = T.IdConcurso " &
                                                    "LEFT JOIN AFPAI06 A6 ON A7.CODEMP = A6.CODEMP " &
                                                    "AND A7.CODFIRMA = A6.CODFIRMA " &
                                                    "AND A7.ANO = A6.ANO " &
                                                    "AND A7.MES = A6.MES " &
                                                    "AND A7.CGFUNCAO = A6.CODFUN " &
                                                    "WHERE " &
                                                    "A7.CODEMP = @CodEmp " &
                                                    "AND A7.Codfirma = @CodFirma " &
                                                    "AND A7.ANO = @Ano " &
                                                    "AND A7.MES = @Mes " &
                                                    "AND A7.ATIVID = 0 " &
                                                    "AND ( A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL ) " &
                                                    "AND A6.ExercicioAtividade = 1 " + sql,
                                                    New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).ToList

            ' The progress bar is reset and sized to the number of database rows, so this phase is
            ' counted separately from the CSV phase.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = listaBase.Count

            ' Each query row is copied into a fresh item; the row object itself is not added to
            ' the list.
            For Each item In listaBase
                Dim admissaoEfetivos = New AdmissaoEfetivos

                ' Municipality and entity come from CadSis, not from the query, so every database
                ' item carries the currently open entity.
                admissaoEfetivos.Municipio = CadSis.CodMunicipio
                admissaoEfetivos.Entidade = CadSis.CodEntidade
                admissaoEfetivos.EntidadeDescricao = CadSis.NomeEntidade

                ' A non-empty CodigoTCE wins. When CodigoTCE is Nothing or "", the item keeps the
                ' AFPAI07.CGFUNCAO code. For example, CGFUNCAO 45 with CodigoTCE "" gives
                ' CodigoCargo 45, and CodigoTCE "7" gives 7.
                If IsNothing(item.CodigoTCE) OrElse item.CodigoTCE = "" Then
                    admissaoEfetivos.CodigoCargo = item.CodigoCargo
                Else
                    admissaoEfetivos.CodigoCargo = item.CodigoTCE
                End If
                ' The holder entity and the expected entity both repeat the current entity and
                ' municipality from CadSis, and the XML writes them unchanged.
                admissaoEfetivos.CodigoEntidadeDetentora = CadSis.CodEntidade
                admissaoEfetivos.CodigoMunicipioEntidadeDetentora = CadSis.CodMunicipio
                admissaoEfetivos.numeroProcessoSelecao = item.numeroProcessoSelecao
                admissaoEfetivos.anoProcessoSelecao = item.anoProcessoSelecao
                admissaoEfetivos.CodigoEntidadePrevista = CadSis.CodEntidade
                admissaoEfetivos.CodigoMunicipioEntidadePrevista = CadSis.CodMunicipio
                admissaoEfetivos.prazoMaximoContratacao = item.prazoMaximoContratacao
                admissaoEfetivos.CpfAdmitido = item.CpfAdmitido
                admissaoEfetivos.nomeAdmitido = item.nomeAdmitido
                admissaoEfetivos.PIS = item.PIS
                ' A null admission date stays Nothing, and the XML check names that admitted
                ' person.
                If item.dataAdmissao IsNot Nothing Then admissaoEfetivos.dataAdmissao = item.dataAdmissao.Value.ToShortDateString
                admissaoEfetivos.cpfResponsavelAdmissao = item.cpfResponsavelAdmissao
                admissaoEfetivos.houveEntregaDeclaracaoBens = item.houveEntregaDeclaracaoBens
                ' Every database item starts as Pendente with the warning icon, and Pendente is
                ' the only status that AdmissaoEfetivosXML exports.
                admissaoEfetivos.Image = My.Resources.warning
                admissaoEfetivos.Status = EnumHelper.Status.Pendente
                admissaoEfetivos.StatusDescricao = EnumHelper.Status.Pendente.ToString

                admissaoEfetivosList.Add(admissaoEfetivos)

                admissaoEfetivos = New AdmissaoEfetivos

                Application.DoEvents()
                ' The bar advances once per copied row, matching the maximum set from
                ' listaBase.Count.
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next

            Return admissaoEfetivosList
        Catch ex As Exception
            MsgBox("Erro ao Verificar registros de Admissão Efetivos. Favor informar a MILELOR Sistemas!", MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rebinds MdiPrincipal's shared CSV grid to the list sorted by Status, then configures the
    ''' generated columns by property name. Each name used below must exist as a column after
    ''' binding, since nothing handles a failed lookup.
    ''' </summary>
    Public Shared Sub ArrumaGrid(admissaoEfetivosList As List(Of AdmissaoEfetivos))
        ' Columns are cleared and the data source is set to Nothing first, so the grid builds its
        ' columns afresh from AdmissaoEfetivos when the new source is set.
        MdiPrincipal.CSVGridView.Columns.Clear()

        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()

        ' OrderBy sorts by the Status enum's underlying values and is stable, so items with equal
        ' status keep their list order. A new list is bound, so later changes to the caller's list
        ' do not show in the grid.
        MdiPrincipal.CSVGridControl.DataSource = admissaoEfetivosList.OrderBy(Function(x) x.Status).ToList

        'Image
        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowIncrementalSearch = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowShowHide = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.ReadOnly = True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsFilter.AllowAutoFilter = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsFilter.AllowFilter = False

        'Municipio
        MdiPrincipal.CSVGridView.Columns("Municipio").Caption = ""
        MdiPrincipal.CSVGridView.Columns("Municipio").Width = 100
        MdiPrincipal.CSVGridView.Columns("Municipio").Visible = False
        MdiPrincipal.CSVGridView.Columns("Municipio").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Municipio").OptionsColumn.AllowMove = False

        'Entidade
        MdiPrincipal.CSVGridView.Columns("Entidade").Caption = ""
        MdiPrincipal.CSVGridView.Columns("Entidade").Width = 100
        MdiPrincipal.CSVGridView.Columns("Entidade").Visible = False
        MdiPrincipal.CSVGridView.Columns("Entidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Entidade").OptionsColumn.AllowMove = False

        'EntidadeDescricao
        MdiPrincipal.CSVGridView.Columns("EntidadeDescricao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("EntidadeDescricao").Width = 100
        MdiPrincipal.CSVGridView.Columns("EntidadeDescricao").Visible = False
        MdiPrincipal.CSVGridView.Columns("EntidadeDescricao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("EntidadeDescricao").OptionsColumn.AllowMove = False

        'CPF Admitido
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").Caption = "CPF"
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").Width = 100
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CpfAdmitido").OptionsColumn.AllowMove = False

        'Nome Admitido
        MdiPrincipal.CSVGridView.Columns("nomeAdmitido").Caption = "Nome"
        MdiPrincipal.CSVGridView.Columns("nomeAdmitido").Width = 350
        MdiPrincipal.CSVGridView.Columns("nomeAdmitido").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("nomeAdmitido").OptionsColumn.AllowMove = False

        'PIS
        MdiPrincipal.CSVGridView.Columns("PIS").Caption = "PIS"
        MdiPrincipal.CSVGridView.Columns("PIS").Width = 100
        MdiPrincipal.CSVGridView.Columns("PIS").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("PIS").OptionsColumn.AllowMove = False

        'dataAdmissao
        MdiPrincipal.CSVGridView.Columns("dataAdmissao").Caption = "Data Admissão"
        MdiPrincipal.CSVGridView.Columns("dataAdmissao").Width = 150
        MdiPrincipal.CSVGridView.Columns("dataAdmissao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("dataAdmissao").OptionsColumn.AllowMove = False

        'CodigoCargo
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").Caption = "Código Cargo"
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").OptionsColumn.AllowMove = False

        'CodigoTCE
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Caption = "Código TCE"
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowMove = False

        'FuncaoComissao
        MdiPrincipal.CSVGridView.Columns("FuncaoComissao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("FuncaoComissao").Width = 80
        MdiPrincipal.CSVGridView.Columns("FuncaoComissao").Visible = False
        MdiPrincipal.CSVGridView.Columns("FuncaoComissao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("FuncaoComissao").OptionsColumn.AllowMove = False

        'CPF Responsavel Admissao
        MdiPrincipal.CSVGridView.Columns("cpfResponsavelAdmissao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("cpfResponsavelAdmissao").Width = 100
        MdiPrincipal.CSVGridView.Columns("cpfResponsavelAdmissao").Visible = False
        MdiPrincipal.CSVGridView.Columns("cpfResponsavelAdmissao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("cpfResponsavelAdmissao").OptionsColumn.AllowMove = False

        'CodigoEntidadeDetentora
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeDetentora").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeDetentora").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeDetentora").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeDetentora").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeDetentora").OptionsColumn.AllowMove = False

        'Prazo Maximo
        MdiPrincipal.CSVGridView.Columns("prazoMaximoContratacao").Caption = "Prazo Máximo Contratação"
        MdiPrincipal.CSVGridView.Columns("prazoMaximoContratacao").Width = 150
        MdiPrincipal.CSVGridView.Columns("prazoMaximoContratacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("prazoMaximoContratacao").OptionsColumn.AllowMove = False

        'CodigoEntidadePrevista
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadePrevista").OptionsColumn.AllowMove = False

        'CodigoMunicipioEntidadeDetentora
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadeDetentora").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadeDetentora").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadeDetentora").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadeDetentora").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadeDetentora").OptionsColumn.AllowMove = False

        'CodigoMunicipioEntidadePrevista
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioEntidadePrevista").OptionsColumn.AllowMove = False

        'numeroProcessoSelecao
        MdiPrincipal.CSVGridView.Columns("numeroProcessoSelecao").Caption = "Numero Processo"
        MdiPrincipal.CSVGridView.Columns("numeroProcessoSelecao").Width = 150
        MdiPrincipal.CSVGridView.Columns("numeroProcessoSelecao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("numeroProcessoSelecao").OptionsColumn.AllowMove = False

        'anoProcessoSelecao
        MdiPrincipal.CSVGridView.Columns("anoProcessoSelecao").Caption = "Ano Processo"
        MdiPrincipal.CSVGridView.Columns("anoProcessoSelecao").Width = 150
        MdiPrincipal.CSVGridView.Columns("anoProcessoSelecao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("anoProcessoSelecao").OptionsColumn.AllowMove = False

        'Status
        MdiPrincipal.CSVGridView.Columns("Status").Caption = ""
        MdiPrincipal.CSVGridView.Columns("Status").Width = 100
        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("Status").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Status").OptionsColumn.AllowMove = False

        'StatusDescricao
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Width = 100
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Visible = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").OptionsColumn.AllowMove = False
    End Sub

    ''' <summary>
    ''' Recreates CadSis.dtInconsistentes and CadSis.dtErro with fixed text columns and no rows,
    ''' discarding whatever was stored in them before. Returns True once both exist, and False only
    ''' if building them throws. The list argument is not read.
    ''' </summary>
    Public Function VerificaErro(admissaoEfetivosList As List(Of AdmissaoEfetivos)) As Boolean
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
            MsgBox("Erro ao Verificar registros de Admissão Efetivos. Favor informar a MILELOR Sistemas!", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stores the admission link for one item and reports whether any row was inserted. Any
    ''' exception returns False without a message.
    ''' </summary>
    Public Function Insert(ByVal admissaoEfetivos As AdmissaoEfetivos) As Boolean
        Try
            ' DynamicParameters takes the item's public properties as parameters. RemoveUnused
            ' makes Dapper send only those referenced in the SQL: houveEntregaDeclaracaoBens,
            ' numeroProcessoSelecao, anoProcessoSelecao and CpfAdmitido.
            Dim parametros As New DynamicParameters(admissaoEfetivos)
            parametros.RemoveUnused = True
            ' Company and firm come from CadSis, not from the item. One row is inserted per
            ' AFPAI09 row matching the CPF, so a CPF found twice adds two rows and still returns
            ' True. When no Concurso matches the number and year, the LEFT JOIN stores IdConcurso
            ' as NULL.
            parametros.Add("CodEmp", CadSis.CodEmp)
            parametros.Add("CodFirma", CadSis.CodFirma)

            ' The admission goes to TrabalhadorAdmissao, where LerBase reads it: the register's
            ' employee with the admitted CPF, and the selection process of that number and year.
            ' Nothing is written, and False comes back, when the register lacks the CPF.
            If banco.Execute("INSERT INTO TrabalhadorAdmissao (CODEMP,CODFIRMA,CHAPA,IdConcurso,houveEntregaDeclaracaoBens) SELECT A9.CODEMP,A9.CODFIRMA,A9.CHAPA,C.ID,@houveEntregaDeclaracaoBens FROM AFPAI09 A9 LEFT JOIN Concurso C ON C.CODEMP = A9.CODEMP AND C.CODFIRMA = A9.CODFIRMA AND C.NUMERO = @numeroProcessoSelecao AND C.ANO = @anoProcessoSelecao WHERE A9.CODEMP = @CodEmp AND A9.CODFIRMA = @CodFirma AND A9.CPF = @CpfAdmitido", parametros) = 0 Then Return False

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one XML file with the list's Pendente items, validates it against a local XSD when
    ''' one exists, and opens the folder in Explorer. Items are checked one by one while the
    ''' document is built in memory. The first failing check shows a message and returns before
    ''' anything is written, so no file is produced unless all items pass.
    ''' </summary>
    Public Shared Sub AdmissaoEfetivosXML(admissaoEfetivosList As List(Of AdmissaoEfetivos))
        Try
            ' Enviado and Inconsistente items are excluded. With none left, the method stops
            ' before checking the month or touching the disk.
            Dim listaAdmissaoEfetivos As List(Of AdmissaoEfetivos) = admissaoEfetivosList.Where(Function(x) x.Status = EnumHelper.Status.Pendente).ToList()

            If listaAdmissaoEfetivos.Count = 0 Then
                MsgBox("Os dados já foram gerados!", MsgBoxStyle.Information)
                Return
            End If

            ' Generation is allowed only when CadSis.Mes is 4, 8 or 12; any other month stops
            ' here.
            If CadSis.Mes <> 4 AndAlso CadSis.Mes <> 8 AndAlso CadSis.Mes <> 12 Then
                MsgBox("A Admissão de Efetivos deve ser gerada somente nos meses 4, 8 ou 12.", MsgBoxStyle.Exclamation)
                Return
            End If

            Dim pasta As String = "AdmissaoEfetivos"

            Dim xmlContents As StringBuilder = New StringBuilder()
            ' The name holds only today's date, so generating twice on the same day overwrites the
            ' earlier file, since the writer below does not append.
            Dim nomeArquivo = "AdmissaoEfetivosXML-" & Today().ToString("dd-MM-yyyy") & ".xml"
            ' The folder is CadSis.CaminhoB\Audesp\<entity name>\AdmissaoEfetivos\<year>\, with
            ' the entity name used as a folder name unchanged. VerificaCaminho receives it before
            ' the file path is combined.
            Dim caminhoPasta As String = CadSis.CaminhoB & "\Audesp\" & CadSis.NomeEntidade & "\" & pasta & "\" & CadSis.Ano & "\"
            CadSis.VerificaCaminho(caminhoPasta)
            Dim caminhoArquivo As String = Path.Combine(caminhoPasta, nomeArquivo)

            ' The maximum equals the number of Pendente items, so the bar is full only when every
            ' item has been written.
            With MdiPrincipal
                .lblTexto.Text = "Gerando XML de Admissão de Efetivos..."
                .BarraCarregamento.EditValue = 0
                .BarraCarregamento.Properties.Maximum = listaAdmissaoEfetivos.Count

                ' The declared ISO-8859-1 matches the StreamWriter's encoding below; changing one
                ' without the other makes the declaration disagree with the bytes on disk.
                xmlContents.AppendLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")
                xmlContents.AppendLine("<adm:AdmissaoEfetivos ")
                xmlContents.AppendLine("    xmlns:adm=""http://www.tce.sp.gov.br/audesp/xml/admissaofetivo""")
                xmlContents.AppendLine("    xmlns:gen=""http://www.tce.sp.gov.br/audesp/xml/generico""")
                xmlContents.AppendLine("    xmlns:ap=""http://www.tce.sp.gov.br/audesp/xml/atospessoal""")
                xmlContents.AppendLine("    xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""")
                ' schemaLocation names the XSD for CadSis.Ano, the same year-specific file looked
                ' for during validation at the end.
                xmlContents.AppendLine("    xsi:schemaLocation=""http://www.tce.sp.gov.br/audesp/xml/admissaofetivo ../admissao/AUDESP_ADMISSAO_EFETIVOS_" & CadSis.Ano & "_A.XSD"">")

                ' The descriptor uses CadSis's year, entity, municipality and month, and the local
                ' clock's date in yyyy-MM-dd form.
                xmlContents.AppendLine("    <adm:Descritor>")
                xmlContents.AppendLine("        <gen:AnoExercicio>" & CadSis.Ano & "</gen:AnoExercicio>")
                xmlContents.AppendLine("        <gen:TipoDocumento>Admissão de Efetivos</gen:TipoDocumento>")
                xmlContents.AppendLine("        <gen:Entidade>" & CadSis.CodEntidade & "</gen:Entidade>")
                xmlContents.AppendLine("        <gen:Municipio>" & CadSis.CodMunicipio & "</gen:Municipio>")
                xmlContents.AppendLine("        <gen:DataCriacaoXML>" & Now.ToString("yyyy-MM-dd") & "</gen:DataCriacaoXML>")
                xmlContents.AppendLine("        <gen:MesExercicio>" & CadSis.Mes & "</gen:MesExercicio>")
                xmlContents.AppendLine("    </adm:Descritor>")

                ' Inicio da lista de admissões
                xmlContents.AppendLine("    <adm:ListaAdmissoes>")

                ' Each item must pass every check below before its Admissao element is appended,
                ' and the progress bar advances only for written items.
                For Each item In listaAdmissaoEfetivos

                    ' Convert.ToString turns Nothing into an empty string, so a missing code is
                    ' caught by the whitespace test instead of failing in Trim.
                    Dim cargo As String = Convert.ToString(item.CodigoCargo).Trim()
                    If String.IsNullOrWhiteSpace(cargo) Then
                        MsgBox("Código do cargo não informado. Admitido: " & Convert.ToString(item.nomeAdmitido), MsgBoxStyle.Exclamation)
                        Return
                    End If

                    Dim nomeAdmitido As String = Convert.ToString(item.nomeAdmitido).Trim()
                    If String.IsNullOrWhiteSpace(nomeAdmitido) Then
                        MsgBox("Nome do admitido não informado.", MsgBoxStyle.Exclamation)
                        Return
                    End If
                    ' The limit counts characters after trimming: a 255-character name passes, a
                    ' 256-character one is refused.
                    If nomeAdmitido.Length > 255 Then
                        MsgBox("O nome do admitido possui mais de 255 caracteres. Nome: " & nomeAdmitido, MsgBoxStyle.Exclamation)
                        Return
                    End If

                    ' Only digits are kept, so "123.456.789-09" becomes "12345678909" and passes.
                    ' A value with 10 or 12 digits, such as one missing a leading zero, is
                    ' refused.
                    Dim cpfAdmitido As String = SomenteNumeros(Convert.ToString(item.CpfAdmitido))
                    If cpfAdmitido.Length <> 11 Then
                        MsgBox("CPF inválido para o admitido " & nomeAdmitido & ".", MsgBoxStyle.Exclamation)
                        Return
                    End If

                    ' The responsible CPF gets the same 11-digit check. LerBase fills it from one
                    ' shared subquery, so a bad value stops generation at the first item.
                    Dim cpfResponsavel As String = SomenteNumeros(Convert.ToString(item.cpfResponsavelAdmissao))
                    If cpfResponsavel.Length <> 11 Then
                        MsgBox("CPF do responsável pela admissão inválido. Admitido: " & nomeAdmitido, MsgBoxStyle.Exclamation)
                        Return
                    End If

                    ' PIS is optional: it is only reduced to digits, and an empty result leaves
                    ' out the pisPasep element below.
                    Dim pis As String = SomenteNumeros(Convert.ToString(item.PIS))

                    ' IsDate is False for Nothing, so a missing admission date stops here. .Date
                    ' then drops any time of day before the value is written as yyyy-MM-dd.
                    If Not IsDate(item.dataAdmissao) Then
                        MsgBox("Data de admissão inválida. Admitido: " & nomeAdmitido, MsgBoxStyle.Exclamation)
                        Return
                    End If
                    Dim dataAdmissao As Date = item.dataAdmissao.Value.Date

                    ' If(..., "") replaces Nothing with an empty string, and " s " normalizes to
                    ' "S". Anything other than S or N, including an empty value, is refused.
                    Dim houveDeclaracao As String = If(item.houveEntregaDeclaracaoBens, "").Trim().ToUpper()
                    If houveDeclaracao <> "S" AndAlso houveDeclaracao <> "N" Then
                        MsgBox("O campo de entrega da declaração de bens deve ser S ou N. Admitido: " & nomeAdmitido, MsgBoxStyle.Exclamation)
                        Return
                    End If

                    ' The process number must be greater than zero.
                    If item.numeroProcessoSelecao <= 0 Then
                        MsgBox("Número do processo seletivo não informado. Admitido: " & nomeAdmitido, MsgBoxStyle.Exclamation)
                        Return
                    End If

                    If item.anoProcessoSelecao <= 0 Then
                        MsgBox("Ano do processo seletivo inválido. Admitido: " & nomeAdmitido, MsgBoxStyle.Exclamation)
                        Return
                    End If

                    ' The number is written as its plain decimal text; for example, 15 becomes
                    ' "15".
                    Dim numeroProcessoSeletivo As String = item.numeroProcessoSelecao.ToString()
                    If String.IsNullOrWhiteSpace(numeroProcessoSeletivo) Then
                        MsgBox("Número do processo seletivo não informado. Admitido: " & nomeAdmitido, MsgBoxStyle.Exclamation)
                        Return
                    End If

                    If item.anoProcessoSelecao <= 0 Then
                        MsgBox("Ano do processo seletivo inválido. Admitido: " & nomeAdmitido, MsgBoxStyle.Exclamation)
                        Return
                    End If

                    ' Each admission repeats the same cargo code in DadosAdmissao and in
                    ' CargoFuncaoEdital. Free-text values pass through EscaparXML, while CadSis
                    ' codes and numeric values are written as they are.
                    xmlContents.AppendLine("       <adm:Admissao>")
                    xmlContents.AppendLine("           <adm:DadosAdmissao>")
                    xmlContents.AppendLine("               <adm:codigoCargo>" & EscaparXML(cargo) & "</adm:codigoCargo>")
                    xmlContents.AppendLine("               <adm:EntidadeDetentora>")
                    xmlContents.AppendLine("                   <ap:CodigoEntidadeDetentora>" & item.CodigoEntidadeDetentora & "</ap:CodigoEntidadeDetentora>")
                    xmlContents.AppendLine("                   <ap:CodigoMunicipioEntidadeDetentora>" & item.CodigoMunicipioEntidadeDetentora & "</ap:CodigoMunicipioEntidadeDetentora>")
                    xmlContents.AppendLine("               </adm:EntidadeDetentora>")
                    xmlContents.AppendLine("               <adm:IdentificacaoProcessoSeletivo>")
                    xmlContents.AppendLine("                   <ap:numeroProcessoSelecao>" & EscaparXML(numeroProcessoSeletivo) & "</ap:numeroProcessoSelecao>")
                    xmlContents.AppendLine("                   <ap:anoProcessoSelecao>" & item.anoProcessoSelecao & "</ap:anoProcessoSelecao>")
                    xmlContents.AppendLine("               </adm:IdentificacaoProcessoSeletivo>")
                    xmlContents.AppendLine("               <adm:CargoFuncaoEdital>")
                    xmlContents.AppendLine("                   <ap:EntidadePrevista>")
                    xmlContents.AppendLine("                       <ap:CodigoEntidadePrevista>" & item.CodigoEntidadePrevista & "</ap:CodigoEntidadePrevista>")
                    xmlContents.AppendLine("                       <ap:CodigoMunicipioEntidadePrevista>" & item.CodigoMunicipioEntidadePrevista & "</ap:CodigoMunicipioEntidadePrevista>")
                    xmlContents.AppendLine("                   </ap:EntidadePrevista>")
                    xmlContents.AppendLine("                   <ap:codigoCargo>" & EscaparXML(cargo) & "</ap:codigoCargo>")
                    xmlContents.AppendLine("               </adm:CargoFuncaoEdital>")
                    xmlContents.AppendLine("           </adm:DadosAdmissao>")
                    xmlContents.AppendLine("           <adm:Admitidos>")
                    xmlContents.AppendLine("               <adm:Admitido>")
                    xmlContents.AppendLine("                   <adm:cpfAdmitido Tipo=""02"">")
                    xmlContents.AppendLine("                       <gen:Numero>" & cpfAdmitido & "</gen:Numero>")
                    xmlContents.AppendLine("                   </adm:cpfAdmitido>")
                    xmlContents.AppendLine("                   <adm:nomeAdmitido>" & EscaparXML(nomeAdmitido) & "</adm:nomeAdmitido>")
                    If Not String.IsNullOrWhiteSpace(pis) Then
                        xmlContents.AppendLine("                   <adm:pisPasep>" & pis & "</adm:pisPasep>")
                    End If
                    xmlContents.AppendLine("                   <adm:dataAdmissao>" & dataAdmissao.ToString("yyyy-MM-dd") & "</adm:dataAdmissao>")
                    xmlContents.AppendLine("                   <adm:houveEntregaDeclaracaoBens>" & houveDeclaracao & "</adm:houveEntregaDeclaracaoBens>")
                    xmlContents.AppendLine("                   <adm:cpfResponsavelAdmissao Tipo=""02"">")
                    xmlContents.AppendLine("                       <gen:Numero>" & cpfResponsavel & "</gen:Numero>")
                    xmlContents.AppendLine("                   </adm:cpfResponsavelAdmissao>")
                    xmlContents.AppendLine("               </adm:Admitido>")
                    xmlContents.AppendLine("           </adm:Admitidos>")
                    xmlContents.AppendLine("       </adm:Admissao>")
                    ' Advances only after the item's whole element has been appended.
                    .BarraCarregamento.EditValue += 1
                Next
                xmlContents.AppendLine("    </adm:ListaAdmissoes>")
                xmlContents.AppendLine(" </adm:AdmissaoEfetivos>")


                ' The file is written in one step after the whole document is built; False
                ' replaces any existing file of the same name.
                Using sw As New StreamWriter(caminhoArquivo, False, System.Text.Encoding.GetEncoding("ISO-8859-1"))
                    sw.Write(xmlContents.ToString())
                End Using

                ' Validation runs only when the year's XSD exists under
                ' .coletor\cfg\Parametros\xsd\admissao in the user's profile folder. ValidaXML
                ' returns the collected error text, and an empty string means the file matched the
                ' schema.
                If File.Exists("C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\admissao\AUDESP_ADMISSAO_EFETIVOS_" & CadSis.Ano & "_A.XSD") Then
                    Dim errosValidacao As String = CadSis.ValidaXML(caminhoArquivo, "C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\admissao\AUDESP_ADMISSAO_EFETIVOS_" & CadSis.Ano & "_A.XSD")

                    If errosValidacao <> "" Then
                        MsgBox(errosValidacao, MsgBoxStyle.Exclamation)
                        .lblTexto.Text = "Arquivo XML gerado com erros!"
                    Else
                        MsgBox("Arquivo XML gerado com sucesso!", MsgBoxStyle.Information)
                        .lblTexto.Text = "Arquivo XML gerado com sucesso!"
                    End If
                Else
                    ' Without the XSD, the file is kept and only a warning is shown.
                    MsgBox("Não foi possível validar o arquivo XML. O arquivo foi gerado, mas pode possuir erros em sua estrutura! Favor verificar o campo 'Caminho XSD Coletor' na tela de Parâmetros Audesp.", MsgBoxStyle.Exclamation)
                    .lblTexto.Text = "Arquivo XML gerado, mas não validado!"
                End If
                ' Explorer opens the output folder in all three validation outcomes; early returns
                ' and exceptions skip this.
                Shell("explorer.exe """ & caminhoPasta & """", AppWinStyle.MaximizedFocus)
            End With
        Catch ex As Exception
            ' Any exception, including IO errors while writing, shows its message. A file may
            ' already exist if the failure came after the write.
            MsgBox("Erro ao gerar XML:" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Escapes the five characters that have predefined XML entities, so the result fits both
    ''' element text and quoted attribute values; for example, "A&amp;B &lt;C&gt;" becomes
    ''' "A&amp;amp;B &amp;lt;C&amp;gt;". Nothing and "" both return "".
    ''' </summary>
    Private Shared Function EscaparXML(valor As String) As String
        If String.IsNullOrEmpty(valor) Then
            Return String.Empty
        End If

        ' "&" must be replaced first. Otherwise the "&" inside entities added later would be
        ' escaped again, so "<" would become "&amp;lt;" instead of "&lt;".
        Return valor.Replace("&", "&amp;").
                     Replace("<", "&lt;").
                     Replace(">", "&gt;").
                     Replace("""", "&quot;").
                     Replace("'", "&apos;")
    End Function

    ''' <summary>
    ''' Keeps, in order, only the characters for which Char.IsDigit is true; "PIS 123.45" gives
    ''' "12345", and Nothing or whitespace gives "". Char.IsDigit also accepts non-ASCII decimal
    ''' digits, which are kept unchanged.
    ''' </summary>
    Private Shared Function SomenteNumeros(valor As String) As String
        If String.IsNullOrWhiteSpace(valor) Then
            Return String.Empty
        End If

        Return New String(valor.Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function

End Class
