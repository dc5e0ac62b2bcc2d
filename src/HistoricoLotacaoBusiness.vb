' Reconciles a semicolon-delimited staffing-history CSV against the LOTACAOAGP table and feeds the
' result to a DevExpress grid on MdiPrincipal. LerCSV reads the file chosen in
' MdiPrincipal.OpenFileDialog1 and marks each row Enviado or Inconsistente by counting matching
' TPREGISTRO 2 rows. LerBase then takes that list and appends every database history row the CSV
' lacks as Pendente, and ArrumaGrid binds and formats the grid, so the calls run in that order.
' VerificaErro and VerificaInconsistencia each rebuild the shared CadSis.dtErro table, and Insert
' writes one history row. CadSis supplies the company, firm, year, month and entity used by the
' queries, while MdiPrincipal.BarraCarregamento shows progress and Application.DoEvents keeps the
' form responsive.
Imports System.IO
Imports System.Text
Imports StimulSoft.Report
Imports Dapper
Imports Dapper.SqlMapper
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid

''' <summary>
''' Every query goes through banco using Dapper's Query and Execute, which the Imports of
''' Dapper.SqlMapper lets the code call without qualification.
''' </summary>
Public Class HistoricoLotacaoBusiness

    Inherits Connection

    ''' <summary>
    ''' Columns.Add(name) with no type gives a String column, so every column except the Bitmap
    ''' "Image" column holds text.
    ''' </summary>
    Public Function TabelaGrid() As DataTable
        Dim dataTable As New DataTable
        dataTable.Columns.Add("Image", GetType(Bitmap))
        dataTable.Columns.Add("Municipio")
        dataTable.Columns.Add("CodEntidade")
        dataTable.Columns.Add("Entidade")
        dataTable.Columns.Add("NomeAgente")
        dataTable.Columns.Add("CPF")
        dataTable.Columns.Add("DataExercicio")
        dataTable.Columns.Add("DataLotacao")
        dataTable.Columns.Add("CargoFuncao")
        dataTable.Columns.Add("Data")
        dataTable.Columns.Add("Situacao")
        dataTable.Columns.Add("CodigoMunicipioLotacao")
        dataTable.Columns.Add("CodigoEntidadeLotacao")
        dataTable.Columns.Add("TpAposentadoria")
        dataTable.Columns.Add("ExercicioAtividade")
        dataTable.Columns.Add("Status")
        dataTable.Columns.Add("FuncaoAtiva")

        Return dataTable
    End Function

    ''' <summary>
    ''' One HistoricoLotacao instance is filled per data row and replaced after it is added. The
    ''' method returns the list of parsed rows, or Nothing if any error other than a malformed line
    ''' occurs.
    ''' </summary>
    Public Function LerCSV() As List(Of HistoricoLotacao)
        Try

            Dim historicoLotacaoList As New List(Of HistoricoLotacao)
            Dim historicoLotacao As New HistoricoLotacao

            ' The path comes from the shared dialog on MdiPrincipal, so a file must already have
            ' been picked there. Encoding.Default reads the file in the system's default code
            ' page.
            Dim info As New FileInfo(MdiPrincipal.OpenFileDialog1.FileName)
            Dim MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(info.FullName, Encoding.Default)

            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.Delimiters = (New String() {";"})
            ' Quoted fields may contain semicolons without being split.
            MyReader.HasFieldsEnclosedInQuotes = True

            While Not MyReader.EndOfData
                Try
                    ' Fields are read by index up to campos(9). A row with fewer than ten fields
                    ' raises IndexOutOfRangeException, which the inner Catch does not handle, so
                    ' the outer handler ends the whole read.
                    Dim campos() As String = MyReader.ReadFields()

                    ' A row counts as the header only when its first field is exactly "Município".
                    ' Header rows add nothing but still advance the progress bar.
                    If campos(0) <> "Município" Then

                        historicoLotacao.Municipio = campos(0)
                        ' Blank fields become "N/A", and the rest of the method tests for "N/A"
                        ' rather than for an empty string.
                        If historicoLotacao.Municipio = "" Then
                            historicoLotacao.Municipio = "N/A"
                        End If

                        historicoLotacao.Entidade = campos(1)
                        If historicoLotacao.Entidade = "" Then
                            historicoLotacao.Entidade = "N/A"
                        End If

                        historicoLotacao.NomeAgente = campos(2)
                        If historicoLotacao.NomeAgente = "" Then
                            historicoLotacao.NomeAgente = "N/A"
                        End If

                        historicoLotacao.CPF = campos(3)
                        If historicoLotacao.CPF = "" Then
                            historicoLotacao.CPF = "N/A"
                        End If

                        historicoLotacao.DataExercicio = campos(4)
                        If historicoLotacao.DataExercicio = "" Then
                            historicoLotacao.DataExercicio = "N/A"
                        End If

                        historicoLotacao.DataLotacao = campos(5)
                        If historicoLotacao.DataLotacao = "" Then
                            historicoLotacao.DataLotacao = "N/A"
                        End If

                        historicoLotacao.NomeCargo = campos(6)
                        If historicoLotacao.NomeCargo = "" Then
                            historicoLotacao.NomeCargo = "N/A"
                        End If

                        historicoLotacao.NomeFuncao = campos(7)
                        If historicoLotacao.NomeFuncao = "" Then
                            historicoLotacao.NomeFuncao = "N/A"
                        End If

                        historicoLotacao.Data = campos(8)
                        If historicoLotacao.Data = "" Then
                            historicoLotacao.Data = "N/A"
                        End If

                        historicoLotacao.Situacao = campos(9)
                        If historicoLotacao.Situacao = "" Then
                            historicoLotacao.Situacao = "N/A"
                        End If

                        ' The description is replaced by its numeric code text, for example
                        ' "Ativo" becomes "1". A blank situation is already "N/A", which
                        ' BuscarSituacao returns unchanged.
                        historicoLotacao.Situacao = BuscarSituacao(historicoLotacao.Situacao)

                        ' Dots and dashes are removed so the CPF compares with the unformatted
                        ' A9.CPF, for example "123.456.789-00" becomes "12345678900".
                        historicoLotacao.CPF = historicoLotacao.CPF.Replace(".", "")
                        historicoLotacao.CPF = historicoLotacao.CPF.Replace("-", "")

                        Dim DataExercicio As String = ""
                        ' CDate parses with the current culture. An empty date became "N/A" above,
                        ' which CDate cannot parse, so it stays "" and the row matches nothing. The
                        ' "yyyy-MM-dd HH:mm:ss" text is what the count query compares against
                        ' DTEXERCICIO, DTLOTACAO and DTHISTORICO.
                        If historicoLotacao.DataExercicio <> "N/A" Then DataExercicio = CDate(historicoLotacao.DataExercicio).ToString("yyyy-MM-dd HH:mm:ss")

                        Dim DataLotacao As String = ""
                        ' The lotação and history dates follow the same conversion rule as the
                        ' exercise date.
                        If historicoLotacao.DataLotacao <> "N/A" Then DataLotacao = CDate(historicoLotacao.DataLotacao).ToString("yyyy-MM-dd HH:mm:ss")

                        Dim DataHistorico As String = ""
                        If historicoLotacao.Data <> "N/A" Then DataHistorico = CDate(historicoLotacao.Data).ToString("yyyy-MM-dd HH:mm:ss")

                        ' The function name takes priority over the cargo name. If both are "N/A",
                        ' Cargo stays "" and can only match an empty A6.DESCRICAO.
                        Dim Cargo As String = ""
                        If historicoLotacao.NomeFuncao <> "N/A" Then
                            Cargo = historicoLotacao.NomeFuncao
                        ElseIf historicoLotacao.NomeCargo <> "N/A" Then
                            Cargo = historicoLotacao.NomeCargo
                        End If

                        Dim Contagem As Integer

                        ' Counts TPREGISTRO 2 rows for the current CadSis company, firm, year and
                        ' month whose agent CPF, three dates and cargo or function description all
                        ' equal the CSV values. COUNT over the trimmed description counts only
                        ' non-null values, and the WHERE clause already requires DESCRICAO =
                        ' @Cargo, so the result is the number of matching rows. COUNT always
                        ' returns one row, so FirstOrDefault yields 0 when nothing matches.
                        Contagem = Query(Of Integer)(banco,
                            "SELECT COUNT ( Replace( LTrim(RTrim(A6.DESCRICAO)), '  ', ' ' ))" &
                                " FROM LOTACAOAGP L" &
                                " LEFT JOIN AFPAI09 A9" &
                                " ON L.CODEMP = A9.CODEMP" &
                                " AND L.CODFIRMA = A9.CODFIRMA" &
                                " AND L.CHAPA = A9.CHAPA" &
                                " LEFT JOIN AFPAI06 A6" &
                                " ON L.CODEMP = A6.CODEMP" &
                                " AND L.CODFIRMA = A6.CODFIRMA" &
                                " AND L.FUNCAO = A6.CODFUN" &
                                " WHERE L.CODEMP =" & CadSis.CodEmp &
                                " AND L.CODFIRMA =" & CadSis.CodFirma &
                                " AND L.TPREGISTRO = 2" &
                                " AND A9.CPF = @CPF" &
                                " AND L.DTEXERCICIO = @DataExercicio" &
                                " AND L.DTLOTACAO = @DataLotacao" &
                                " AND L.DTHISTORICO = @DataHistorico" &
                                " AND A6.DESCRICAO = @Cargo" &
                                " AND A6.ANO =" & CadSis.Ano &
                                " AND A6.MES =" & CadSis.Mes,
                                New With {.CPF = historicoLotacao.CPF, .DataExercicio = DataExercicio, .DataLotacao = DataLotacao,
                                          .DataHistorico = DataHistorico, .Cargo = Cargo}).FirstOrDefault

                        ' Looks up the first history row for the CPF alone, ignoring dates and
                        ' cargo, and reads it late-bound. Its only use is filling Chapa when
                        ' Contagem > 0. Every row the count query matched also satisfies this
                        ' query's filters, so data is non-null in that branch.
                        Dim data = Query(banco, "SELECT A9.CHAPA,DESCRICAO,FUNCAO FROM LOTACAOAGP L" &
                    " LEFT JOIN AFPAI09 A9" &
                    " ON L.CODEMP = A9.CODEMP" &
                    " AND L.CODFIRMA = A9.CODFIRMA" &
                    " AND L.CHAPA = A9.CHAPA" &
                    " LEFT JOIN AFPAI06 A6" &
                    " ON L.CODEMP = A6.CODEMP" &
                    " AND L.CODFIRMA = A6.CODFIRMA" &
                    " AND L.FUNCAO = A6.CODFUN" &
                    " WHERE L.CODEMP = " & CadSis.CodEmp &
                    " AND L.CODFIRMA = " & CadSis.CodFirma &
                    " AND L.TPREGISTRO = 2" &
                    " AND A9.CPF = @CPF" &
                    " AND A6.ANO =" & CadSis.Ano &
                    " AND A6.MES =" & CadSis.Mes,
                    New With {.CPF = historicoLotacao.CPF}).FirstOrDefault

                        ' Fills the display name with the same priority as Cargo. When both names
                        ' are "N/A", NomeCargoFuncao keeps its default value.
                        If historicoLotacao.NomeFuncao <> "N/A" Then
                            historicoLotacao.NomeCargoFuncao = historicoLotacao.NomeFuncao
                        ElseIf historicoLotacao.NomeCargo <> "N/A" Then
                            historicoLotacao.NomeCargoFuncao = historicoLotacao.NomeCargo
                        End If

                        ' A CSV row with no exact database match is Inconsistente. CadSis.Total
                        ' ends up one higher in both branches and is never reset here, so it grows
                        ' across calls unless the caller clears it.
                        If Contagem = 0 Then
                            historicoLotacao.Status = EnumHelper.Status.Inconsistente
                            historicoLotacao.StatusDescricao = EnumHelper.Status.Inconsistente.ToString()
                            historicoLotacao.Image = My.Resources.cancel_blue
                            If CadSis.Total = 0 Then
                                CadSis.Total = 1
                            Else
                                CadSis.Total += 1
                            End If

                        Else
                            ' A matched row is Enviado and takes its Chapa from the CPF lookup
                            ' above.
                            historicoLotacao.Status = EnumHelper.Status.Enviado
                            historicoLotacao.StatusDescricao = EnumHelper.Status.Enviado.ToString()
                            historicoLotacao.Image = My.Resources.ok

                            historicoLotacao.Chapa = data.CHAPA
                        End If


                        ' A new instance is created after each Add because the list holds a
                        ' reference. Reusing the object would overwrite the row that was just
                        ' added.
                        historicoLotacaoList.Add(historicoLotacao)
                        historicoLotacao = New HistoricoLotacao

                    End If
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    ' A malformed line is skipped and reading continues. Execution stops in the
                    ' debugger only when one is attached.
                    If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                End Try

                ' The bar advances once per record read, including header and skipped lines. Its
                ' Maximum is not set in this method.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            End While
            MyReader.Close()

            Application.DoEvents()
            ' The loading indicator is hidden only on this success path. If an exception occurs,
            ' the outer Catch returns without hiding it.
            MdiPrincipal.pbLoading.Visible = False

            Return historicoLotacaoList

        Catch ex As Exception
            ' Any failure, including a CDate that cannot parse a date field, discards the rows
            ' read so far and returns Nothing.
            MsgBox("Erro ao Ler CSV do Histórico de Lotação. Favor informar a EldeVan!", MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps an exact situation description to a code from "1" to "26". The comparison is case- and
    ''' accent-sensitive, so "ativo" or unmatched text comes back unchanged. No return type is
    ''' declared, so the result is typed Object.
    ''' </summary>
    Private Function BuscarSituacao(situacao As String)

        If situacao = "Ativo" Then
            situacao = "1"

        ElseIf situacao = "Aposentado" Then
            situacao = "2"

        ElseIf situacao = "Cedido de" Then
            situacao = "3"

        ElseIf situacao = "Cedido para" Then
            situacao = "4"

        ElseIf situacao = "Demitido" Then
            situacao = "5"

        ElseIf situacao = "Encerramento da Lotação" Then
            situacao = "6"

        ElseIf situacao = "Exonerado" Then
            situacao = "7"

        ElseIf situacao = "Falecido" Then
            situacao = "8"

        ElseIf situacao = "Fim de cessão" Then
            situacao = "9"

        ElseIf situacao = "Licença sem vencimento" Then
            situacao = "10"

        ElseIf situacao = "Licença saúde superior a 15 dias" Then
            situacao = "11"

        ElseIf situacao = "Reformado" Then
            situacao = "12"

        ElseIf situacao = "Transferido para Reserva" Then
            situacao = "13"

        ElseIf situacao = "Licença por Motivo de Doença em Pessoa da Família" Then
            situacao = "14"

        ElseIf situacao = "Licença por Motivo de Afastamento do Cônjuge" Then
            situacao = "15"

        ElseIf situacao = "Licença para o Serviço Militar" Then
            situacao = "16"

        ElseIf situacao = "Licença para Atividade Política" Then
            situacao = "17"

        ElseIf situacao = "Licença para Capacitação" Then
            situacao = "18"

        ElseIf situacao = "Licença Para Tratar Interesses Particulares" Then
            situacao = "19"

        ElseIf situacao = "Licença para desempenho de Mandato Classista" Then
            situacao = "20"

        ElseIf situacao = "Licença para Tratamento de Saúde" Then
            situacao = "21"

        ElseIf situacao = "Licença-Gestante ou Adotante" Then
            situacao = "22"

        ElseIf situacao = "Licença Paternidade" Then
            situacao = "23"

        ElseIf situacao = "Licença por acidente no exercício de suas atribuições" Then
            situacao = "24"

        ElseIf situacao = "Licença por doença profissional" Then
            situacao = "25"

        ElseIf situacao = "Licença sem Prejuízo de Vencimento" Then
            situacao = "26"

        End If

        Return situacao

    End Function

    ''' <summary>
    ''' Returns the number of TbAudesp rows for the company, firm and given entity name, as text. On
    ''' an exception it returns 1, so LerBase treats a failed check as configured.
    ''' </summary>
    Public Function VerificaAudesp(ByVal NomeEntidade As String) As String

        Try
            Return Query(Of String)(banco, "SELECT COUNT (*) FROM TbAudesp WHERE " &
                    "CODEMP = @empresa " &
                    "AND CODFIRMA = @firma " &
                    "AND NOMEENTIDADE = @nomeEntidade", New With {.empresa = CadSis.CodEmp, .firma = CadSis.CodFirma, .nomeEntidade = NomeEntidade}).FirstOrDefault
        Catch ex As Exception
            Return 1
        End Try
    End Function

    Public Function LerBase(ByVal historicoList As List(Of HistoricoLotacao)) As List(Of HistoricoLotacao)

        Try

            ' total is a String compared with 0, so a "0" count shows the message. Exit Try then
            ' leaves the function without a Return, and the caller receives Nothing.
            Dim total As String = VerificaAudesp(CadSis.NomeEntidade)

            If total = 0 Then
                MsgBox("Erro ao verificar dados do AUDESP, favor conferir a parametrização!", MsgBoxStyle.Critical)
                Exit Try
            End If

            ' Loads every TPREGISTRO 2 history row for the company and firm. It joins the agent
            ' (A9), the cargo or function for the CadSis year and month (A6), and the employment
            ' row for that period (A7, inner join). It also joins the row whose TPREGISTRO is one
            ' lower with the same agent, function and dates, which supplies exercicioatividade.
            ' Rows are dropped when they have PensaoJudicial 'S', a dismissal on or before the
            ' fixed cutoff, GERAAUDESP other than 1, or NaoGeraAposentado set. The aliases match
            ' HistoricoLotacao property names so Dapper can map the columns.
            Dim dataAgentes = Query(Of HistoricoLotacao)(banco,
                "SELECT A9.CHAPA, A9.CPF, A9.Nome AS NomeAgente, L.situacao, LT.exercicioatividade," &
                " A6.CodigoTCE, A6.DESCRICAO AS NomeCargoFuncao, L.TipoAposentadoria," &
                " L.MunCedido AS CodigoMunicipioLotacao, L.EntCedido AS CodigoEntidadeLotacao," &
                " L.DTHistorico AS Data, L.DTEXERCICIO AS DataExercicio, L.DTLotacao AS DataLotacao," &
                " A6.CodFun AS CargoFuncao, A6.FuncaoAtiva" &
                " FROM LOTACAOAGP L LEFT JOIN AFPAI09 A9 ON L.CODEMP = A9.CODEMP" &
                " AND L.CODFIRMA = A9.CODFIRMA" &
                " AND L.CHAPA = A9.CHAPA" &
                " LEFT JOIN AFPAI06 A6 ON L.CODEMP = A6.CODEMP" &
                " AND L.CODFIRMA = A6.CODFIRMA" &
                " AND A6.ANO = @Ano" &
                " AND A6.MES = @Mes" &
                " AND L.FUNCAO = A6.CODFUN" &
                " LEFT JOIN LOTACAOAGP LT ON L.codemp = LT.codemp" &
                " AND L.codfirma = LT.codfirma" &
                " AND L.chapa = LT.chapa" &
                " AND L.funcao = LT.funcao" &
                " AND L.dtexercicio = LT.DTEXERCICIO" &
                " AND L.DTLOTACAO = LT.DTLOTACAO" &
                " AND LT.TPREGISTRO = L.TPREGISTRO - 1" &
                " INNER JOIN AFPAI07 A7 ON L.CODEMP = A7.CODEMP" &
                " AND L.CODFIRMA = A7.CODFIRMA" &
                " AND A6.ANO = A7.ANO" &
                " AND A6.MES = A7.MES" &
                " AND L.CHAPA = A7.CHAPA" &
                " WHERE L.CODEMP = @Empresa" &
                " AND L.CODFIRMA = @Firma" &
                " AND L.TPREGISTRO = 2" &
                " AND ( A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL )" & " AND ( A7.DTDEMISSAO IS NULL OR A7.DTDEMISSAO > '08/31/2016' )" &
                " AND A6.GERAAUDESP = 1" &
                " AND ( A7.NaoGeraAposentado = 0 OR A7.NaoGeraAposentado IS NULL )" & " ORDER BY L.chapa ASC ",
                New With {.empresa = CadSis.CodEmp, .firma = CadSis.CodFirma, .ano = CadSis.Ano, .mes = CadSis.Mes}).ToList

            ' The bar is reset here, with one step per database row.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = dataAgentes.Count

            For Each item In dataAgentes

                ' When a CodigoTCE exists it replaces the CodFun value in CargoFuncao. That
                ' replaced value is what Insert writes to FUNCAO for such an item.
                If item.CodigoTCE <> "" Then
                    item.CargoFuncao = item.CodigoTCE
                End If

                ' Database dates are reduced to the culture's short date text because the CSV
                ' dates are compared below as plain strings. A CSV date written in any other
                ' format will never match, even when it is the same day. An empty or null value
                ' stays empty.
                If Convert.ToString(item.Data) <> "" Then
                    item.Data = CDate(item.Data).ToShortDateString
                End If

                If Convert.ToString(item.DataExercicio) <> "" Then
                    item.DataExercicio = CDate(item.DataExercicio).ToShortDateString
                End If

                If Convert.ToString(item.DataLotacao) <> "" Then
                    item.DataLotacao = CDate(item.DataLotacao).ToShortDateString
                End If

                ' Counts CSV items with the same CPF, the same cargo or function name
                ' (case-insensitive and trimmed), the current entity (case-insensitive), all three
                ' dates, and Situacao compared with the CSV code text. And is used rather than
                ' AndAlso, so every term is evaluated, and a Nothing NomeCargoFuncao on either
                ' side throws into the Catch below.
                Dim contagem As Integer = (From x In historicoList
                                           Where x.CPF = item.CPF And x.NomeCargoFuncao.ToUpper.Trim = item.NomeCargoFuncao.ToUpper.Trim _
                                   And x.Entidade.ToUpper = CadSis.NomeEntidade.ToUpper _
                                   And x.DataExercicio = item.DataExercicio _
                                   And x.DataLotacao = item.DataLotacao _
                                   And x.Data = item.Data _
                                   And x.Situacao = item.Situacao).Count

                ' A database row with no CSV counterpart becomes Pendente and is stamped with the
                ' current municipality and entity. Appended items are searched by later iterations
                ' too, so a later database row identical in the compared fields is not added a
                ' second time.
                If contagem = 0 Then
                    item.Image = My.Resources.warning
                    item.Municipio = CadSis.CodMunicipio
                    item.Entidade = CadSis.NomeEntidade
                    item.CodEntidade = CadSis.CodEntidade
                    item.Status = EnumHelper.Status.Pendente
                    item.StatusDescricao = EnumHelper.Status.Pendente.ToString()

                    historicoList.Add(item)
                    item = New HistoricoLotacao

                End If

                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next

            ' The grid receives a sorted copy. The list returned to the caller keeps CSV rows
            ' first, followed by appended rows in chapa order.
            MdiPrincipal.HistoricoGridControl.DataSource = historicoList.OrderBy(Function(x) x.CPF).ThenBy(Function(x) x.NomeCargoFuncao).ThenBy(Function(x) x.DataLotacao).ThenBy(Function(x) x.Data).ToList

            Return historicoList

        Catch ex As Exception
            MsgBox("Erro ao Verificar registros do Histórico de Lotação. Favor informar a EldeVan!", MsgBoxStyle.Critical)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Rebinds the grid to the list ordered by Status and then by Chapa as an integer.
    ''' CInt(Nothing) is 0, so items without a Chapa sort first within their status, but a
    ''' non-numeric Chapa throws. Each Columns("...") lookup below expects a HistoricoLotacao
    ''' property of that name.
    ''' </summary>
    Public Shared Sub ArrumaGrid(ByVal historicoList As List(Of HistoricoLotacao))
        ' With no columns defined, the grid generates one column per public property when the data
        ' source is assigned. The named lookups below depend on those generated columns.
        MdiPrincipal.HistoricoGridView.Columns.Clear()

        ' The old binding is dropped and refreshed before the new list is assigned, so no columns
        ' or rows from a previous load remain.
        MdiPrincipal.HistoricoGridControl.DataSource = Nothing
        MdiPrincipal.HistoricoGridControl.RefreshDataSource()
        MdiPrincipal.HistoricoGridView.RefreshData()

        MdiPrincipal.HistoricoGridControl.DataSource = historicoList.OrderBy(Function(x) x.Status).ThenBy(Function(x) CInt(x.Chapa)).ToList

        ' The Image column is a narrow, fixed, captionless status-icon column with editing,
        ' moving, sizing, sorting, grouping and filtering all turned off.
        MdiPrincipal.HistoricoGridView.Columns("Image").Caption = " "
        MdiPrincipal.HistoricoGridView.Columns("Image").Width = 25
        MdiPrincipal.HistoricoGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Image").OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.False
        MdiPrincipal.HistoricoGridView.Columns("Image").OptionsColumn.AllowIncrementalSearch = False
        MdiPrincipal.HistoricoGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.HistoricoGridView.Columns("Image").OptionsColumn.AllowShowHide = False
        MdiPrincipal.HistoricoGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.HistoricoGridView.Columns("Image").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
        MdiPrincipal.HistoricoGridView.Columns("Image").OptionsColumn.FixedWidth = True
        MdiPrincipal.HistoricoGridView.Columns("Image").OptionsColumn.ReadOnly = True
        MdiPrincipal.HistoricoGridView.Columns("Image").OptionsFilter.AllowAutoFilter = False
        MdiPrincipal.HistoricoGridView.Columns("Image").OptionsFilter.AllowFilter = False

        ' Hidden columns get an empty caption and Visible False. Only Image, NomeAgente, CPF, the
        ' three dates, NomeCargoFuncao and Situacao stay visible.
        MdiPrincipal.HistoricoGridView.Columns("Municipio").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("Municipio").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("Municipio").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("Municipio").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Municipio").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Entidade").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("Entidade").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("Entidade").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("Entidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Entidade").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Chapa").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("Chapa").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("Chapa").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("Chapa").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Chapa").OptionsColumn.AllowMove = False

        ' The visible data columns keep their default visibility and are set read-only and fixed
        ' in position.
        MdiPrincipal.HistoricoGridView.Columns("NomeAgente").Caption = "Nome do Agente"
        MdiPrincipal.HistoricoGridView.Columns("NomeAgente").Width = 350
        MdiPrincipal.HistoricoGridView.Columns("NomeAgente").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("NomeAgente").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("CPF").Caption = "CPF"
        MdiPrincipal.HistoricoGridView.Columns("CPF").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("CPF").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("CPF").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("DataExercicio").Caption = "Data Exercicio"
        MdiPrincipal.HistoricoGridView.Columns("DataExercicio").Width = 150
        MdiPrincipal.HistoricoGridView.Columns("DataExercicio").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("DataExercicio").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("DataLotacao").Caption = "Data Lotação"
        MdiPrincipal.HistoricoGridView.Columns("DataLotacao").Width = 150
        MdiPrincipal.HistoricoGridView.Columns("DataLotacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("DataLotacao").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Data").Caption = "Data Histórico"
        MdiPrincipal.HistoricoGridView.Columns("Data").Width = 140
        MdiPrincipal.HistoricoGridView.Columns("Data").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Data").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("CodEntidade").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("CodEntidade").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("CodEntidade").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("CodEntidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("CodEntidade").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("CargoFuncao").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("CargoFuncao").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("CargoFuncao").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("CargoFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("CargoFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("CodigoTCE").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("CodigoTCE").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("CodigoTCE").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("CodigoTCE").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("CodigoTCE").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("NomeCargo").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("NomeCargo").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("NomeCargo").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("NomeCargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("NomeCargo").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("NomeFuncao").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("NomeFuncao").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("NomeFuncao").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("NomeFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("NomeFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("NomeCargoFuncao").Caption = "Nome da Função/Cargo"
        MdiPrincipal.HistoricoGridView.Columns("NomeCargoFuncao").Width = 350
        MdiPrincipal.HistoricoGridView.Columns("NomeCargoFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("NomeCargoFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Status").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("Status").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("Status").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("Status").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Status").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("StatusDescricao").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("StatusDescricao").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("StatusDescricao").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("StatusDescricao").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("StatusDescricao").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Situacao").Caption = "Situação"
        MdiPrincipal.HistoricoGridView.Columns("Situacao").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("Situacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Situacao").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("CodigoMunicipioLotacao").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("CodigoMunicipioLotacao").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("CodigoMunicipioLotacao").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("CodigoMunicipioLotacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("CodigoMunicipioLotacao").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("CodigoEntidadeLotacao").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("CodigoEntidadeLotacao").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("CodigoEntidadeLotacao").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("CodigoEntidadeLotacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("CodigoEntidadeLotacao").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("TipoAposentadoria").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("TipoAposentadoria").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("TipoAposentadoria").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("TipoAposentadoria").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("TipoAposentadoria").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("ExercicioAtividade").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("ExercicioAtividade").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("ExercicioAtividade").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("ExercicioAtividade").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("ExercicioAtividade").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("FuncaoAtiva").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("FuncaoAtiva").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("FuncaoAtiva").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("FuncaoAtiva").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("FuncaoAtiva").OptionsColumn.AllowMove = False

    End Sub

    ''' <summary>
    ''' Each call rebuilds CadSis.dtInconsistentes and CadSis.dtErro from scratch. Rows missing a
    ''' required field go to dtErro as Invalido, and remaining Status 1 rows go to dtInconsistentes.
    ''' The function returns True, or False after an exception.
    ''' </summary>
    Public Function VerificaErro(ByVal historicoList As List(Of HistoricoLotacao)) As Boolean
        Try

            Dim CPF As String = ""
            Dim DataExercicio As String = ""
            Dim DataLotacao As String = ""
            Dim DataHistorico As String = ""
            Dim Situacao As String = ""
            Dim Campos As String = ""

            ' Assigning new DataTable instances means any earlier reference to these tables still
            ' points to the previous contents.
            CadSis.dtInconsistentes = New DataTable

            CadSis.dtInconsistentes.Columns.Add("NomeAgente")
            CadSis.dtInconsistentes.Columns.Add("CPF")
            CadSis.dtInconsistentes.Columns.Add("DTLOTACAO")
            CadSis.dtInconsistentes.Columns.Add("DTEXERCICIO")
            CadSis.dtInconsistentes.Columns.Add("DTHISTORICO")
            CadSis.dtInconsistentes.Columns.Add("CARGO")

            CadSis.dtErro = New DataTable

            CadSis.dtErro.Columns.Add("Codigo")
            CadSis.dtErro.Columns.Add("Descricao")
            CadSis.dtErro.Columns.Add("Erro")

            ' Campos collects the missing-field names for the current item. It is cleared whenever
            ' an error row is written, so each item starts empty.
            For Each item In historicoList

                CPF = item.CPF
                ' In VB, a Nothing string equals "", so null fields from the database count as
                ' missing. CSV blanks were already turned into "N/A" and pass this check.
                If CPF = "" Then
                    If Campos <> "" Then
                        Campos &= ", CPF"
                    Else
                        Campos &= "CPF"
                    End If
                End If

                ' Database dates that were null stay "" after LerBase, so they are reported here.
                DataExercicio = item.DataExercicio
                If DataExercicio = "" Then
                    If Campos <> "" Then
                        Campos &= ", Data de Exercício"
                    Else
                        Campos &= "Data de Exercício"
                    End If
                End If
                DataLotacao = item.DataLotacao
                If DataLotacao = "" Then
                    If Campos <> "" Then
                        Campos &= ", Data de Lotação"
                    Else
                        Campos &= "Data de Lotação"
                    End If
                End If

                DataHistorico = item.Data
                If DataHistorico = "" Then
                    If Campos <> "" Then
                        Campos &= ", Data de Histórico"
                    Else
                        Campos &= "Data de Histórico"
                    End If
                End If

                Situacao = item.Situacao
                If Situacao = "" Then
                    If Campos <> "" Then
                        Campos &= ", Situação"
                    Else
                        Campos &= "Situação"
                    End If
                End If

                ' Example: an item with no CPF and no history date produces the error text "CPF,
                ' Data de Histórico". The item's earlier status is overwritten with Invalido, so
                ' it never reaches dtInconsistentes.
                If Campos <> "" Then

                    Dim linha As DataRow = CadSis.dtErro.NewRow

                    linha("Codigo") = item.CPF
                    linha("Descricao") = item.NomeAgente
                    linha("Erro") = Campos

                    item.Status = EnumHelper.Status.Invalido
                    item.StatusDescricao = EnumHelper.Status.Invalido.ToString()

                    Campos = ""
                    CadSis.dtErro.Rows.Add(linha)

                ElseIf item.Status = EnumHelper.Status.Inconsistente Then

                    Dim linha As DataRow = CadSis.dtInconsistentes.NewRow

                    linha("NomeAgente") = item.NomeAgente
                    linha("CPF") = item.CPF
                    linha("DTLOTACAO") = item.DataLotacao
                    linha("DTEXERCICIO") = item.DataExercicio
                    linha("DTHISTORICO") = item.Data
                    linha("CARGO") = item.NomeCargoFuncao

                    CadSis.dtInconsistentes.Rows.Add(linha)

                End If

            Next

            Application.DoEvents()

            ' True means the check ran, not that the list has no problems. Callers inspect the row
            ' counts of CadSis.dtErro and CadSis.dtInconsistentes.
            Return True
        Catch ex As Exception
            MsgBox("Erro ao Verificar registros do Histórico de Lotação. Favor informar a EldeVan!", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists the current period's agents whose function lacks a TPREGISTRO 1 lotação row, or lacks
    ''' a TPREGISTRO 2 history row with the same function and dates. It rebuilds CadSis.dtErro with
    ''' its own column set, replacing any table VerificaErro built, and shows a report when problems
    ''' exist. It returns True when errors were found and False otherwise, typed as Object.
    ''' </summary>
    Public Function VerificaInconsistencia(Optional ByVal nomeDesc As String = "")

        ' H is joined through L's columns, so when the lotação row is missing the history columns
        ' are null as well. The query reads the A7, A9 and A6 rows for the CadSis company, firm,
        ' year and month, and is read late-bound.
        Dim data = Query(banco, "SELECT A7.chapa, A7.CGFUNCAO AS funcao, A7.FUNCDESCR AS descricao, A9.nome, L.CHAPA AS LotacaoChapa, H.CHAPA AS HistoricoChapa" &
              " FROM AFPAI07 A7" &
              " LEFT JOIN AFPAI09 A9" &
              " ON A9.CODEMP = A7.CODEMP" &
              " AND A9.CODFIRMA = A7.CODFIRMA" &
              " AND A9.CHAPA = A7.CHAPA" &
              " LEFT JOIN LOTACAOAGP L" &
              " ON A7.CODEMP = L.CODEMP" &
              " AND A7.CODFIRMA = L.CODFIRMA" &
              " AND A7.CHAPA = L.CHAPA" &
              " AND A7.CGFUNCAO = L.FUNCAO" &
              " AND L.TPREGISTRO = 1" &
              " LEFT JOIN LOTACAOAGP H" &
              " ON H.CODEMP = L.CODEMP" &
              " AND H.CODFIRMA = L.CODFIRMA" &
              " AND H.CHAPA = L.CHAPA" &
              " AND H.FUNCAO = L.FUNCAO" &
              " AND H.DTLOTACAO = L.DTLOTACAO" &
              " AND H.DTEXERCICIO = L.DTEXERCICIO" &
              " AND H.TPREGISTRO = 2" &
              " LEFT JOIN AFPAI06 A6" &
              " ON A6.CODEMP = A7.CODEMP" &
              " AND A6.CODFIRMA = A7.CODFIRMA" &
              " AND A6.CODFUN = A7.CGFUNCAO" &
              " AND A6.ANO = A7.ANO" &
              " AND A6.MES = A7.MES" &
              " WHERE A7.CODEMP = " & CadSis.CodEmp & " AND" &
              " A7.CODFIRMA = " & CadSis.CodFirma & " AND" &
              " A7.ANO = " & CadSis.Ano & " AND" &
              " A7.MES = " & CadSis.Mes &
              " AND A6.GeraAudesp = 1" &
                " AND ( A7.ATIVID <> 1 OR ( A7.ATIVID = 1 AND DTDEMISSAO > '08/01/2016' ))" &
              " AND ( A9.PENSAOJUDICIAL <> 'S' OR A9.PENSAOJUDICIAL IS NULL )").ToList

        Dim LotacaoChapa As String
        Dim HistoricoChapa As String

        Dim Erro As String = ""

        CadSis.dtErro = New DataTable

        CadSis.dtErro.Columns.Add("Chapa")
        CadSis.dtErro.Columns.Add("Nome")
        CadSis.dtErro.Columns.Add("Funcao")
        CadSis.dtErro.Columns.Add("Descricao")
        CadSis.dtErro.Columns.Add("Erro")

        For Each item In data

            ' A column with no joined row arrives as Nothing, which equals "" in VB. An agent
            ' missing both rows therefore gets "Faltando Lotação, faltando Hístórico".
            LotacaoChapa = item.LotacaoChapa
            If LotacaoChapa = "" Then
                If Erro <> "" Then
                    Erro &= ", faltando Lotação"
                Else
                    Erro &= "Faltando Lotação"
                End If
            End If

            HistoricoChapa = item.HistoricoChapa
            If HistoricoChapa = "" Then
                If Erro <> "" Then
                    Erro &= ", faltando Hístórico"
                Else
                    Erro &= "Faltando Hístórico"
                End If
            End If

            ' One error row is written per problem agent, and Erro is cleared so the next agent
            ' starts empty.
            If Erro <> "" Then

                Dim linha As DataRow = CadSis.dtErro.NewRow

                linha("Chapa") = item.chapa
                linha("Nome") = item.nome
                linha("Funcao") = item.funcao
                linha("Descricao") = item.descricao
                linha("Erro") = Erro
                Erro = ""
                CadSis.dtErro.Rows.Add(linha)

            End If

        Next

        ' The count is shown before the report opens. The report is loaded from the relatorios
        ' folder beside the executable.
        If CadSis.dtErro.Rows.Count > 0 Then
            MsgBox("Foram encontrados " & CadSis.dtErro.Rows.Count & " erros!", MsgBoxStyle.Information)

            Dim report As New StiReport
            report.Load(Application.StartupPath & "\relatorios\registros_inconsistentesLotacaoHistorico.mrt")

            ' Clearing the dictionary's databases leaves the report with only the data registered
            ' below: "Firma" from FirmaBusiness and "erros" from dtErro.
            report.Dictionary.Databases.Clear()

            Dim firma = New FirmaBusiness().GetFirma

            report.RegData("Firma", firma)

            report.RegData("erros", CadSis.dtErro)
            report.Compile()
            report.Show()

            Return True
        Else
            Return False

        End If
    End Function

    ''' <summary>
    ''' Returns the CHAPA registered for the CPF in the current company and firm. SingleOrDefault
    ''' throws when more than one row matches, and the Catch turns that into Nothing, so no match
    ''' and duplicate matches look the same to the caller.
    ''' </summary>
    Public Function VerificaChapa(CPF As String)
        Try
            Return Query(Of String)(banco, "SELECT CHAPA FROM AFPAI09" &
                " WHERE CODEMP = " & CadSis.CodEmp &
                " AND CODFIRMA = " & CadSis.CodFirma &
                " AND CPF = @CPF", New With {.CPF = CPF}).SingleOrDefault
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes one TPREGISTRO 2 row (tipo) for the item and returns True, or returns False on any
    ''' exception. CDate throws on "N/A" or empty date text, so such items are never inserted.
    ''' </summary>
    Public Function Insert(historicoLotacao As HistoricoLotacao) As Boolean

        Try

            Dim tipo As Integer = 2
            Dim DataHora As String = Now.ToString("yyyy/MM/dd HH:mm:ss")
            ' DTInclusao fills DTINCLUSAO and DataHora the DataHora column, both with the current
            ' time. The entry's own history date is DTHistoricoLotacao.
            Dim DTInclusao As String = Now.ToString("yyyy/MM/dd HH:mm:ss")
            ' The item's culture-formatted date text is reparsed and written as "yyyy/MM/dd
            ' HH:mm:ss", the same pattern used for the inclusion timestamp.
            Dim DTHistoricoLotacao As String = CDate(historicoLotacao.Data).ToString("yyyy/MM/dd HH:mm:ss")
            Dim DTExercicio As String = CDate(historicoLotacao.DataExercicio).ToString("yyyy/MM/dd HH:mm:ss")
            Dim DTLotacao As String = CDate(historicoLotacao.DataLotacao).ToString("yyyy/MM/dd HH:mm:ss")

            ' CODEMP, CODFIRMA and all dates are placed directly into the SQL text. CHAPA, FUNCAO
            ' (from CargoFuncao), SITUACAO, user and machine name are passed as parameters.
            Execute(banco, "INSERT INTO LOTACAOAGP (CODEMP,CODFIRMA,DTINCLUSAO,CHAPA,FUNCAO,TPREGISTRO,DTEXERCICIO,DTLOTACAO,DTHISTORICO,SITUACAO,Usuario,Maquina,DataHora) " &
                "VALUES (" & CadSis.CodEmp & "," & CadSis.CodFirma & ",'" & DTInclusao & "',@CHAPA,@CargoFUNCAO," & tipo & ",'" & DTExercicio & "','" & DTLotacao & "','" & DTHistoricoLotacao & "',@SITUACAO,@Usuario, @Maquina, '" & DataHora & "')",
                New With {.CHAPA = historicoLotacao.Chapa, .CargoFUNCAO = historicoLotacao.CargoFuncao, .SITUACAO = historicoLotacao.Situacao,
                          .Usuario = CadSis.USUARIO, .Maquina = Environment.MachineName})
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
