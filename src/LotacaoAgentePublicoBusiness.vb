Imports System.IO
Imports Dapper

''' <summary>
''' Compares the court's CSV of Lotação de Agente Público with the lotação rows of LOTACAOAGP
''' (TPREGISTRO = 1) and marks each record 0 Invalido, 1 Inconsistente, 2 Pendente or 3 Enviado.
''' </summary>
Public Class LotacaoAgentePublicoBusiness
    Inherits Connection

    ''' <summary>
    ''' Reads the file chosen in MdiPrincipal.OpenFileDialog1: Município; Entidade; Nome; CPF;
    ''' Data de Exercício; Data de Lotação; Cargo; Função. Lines before the "Município" header (the
    ''' title) and the header itself are skipped. Returns Nothing on any error.
    ''' </summary>
    Public Function LerCSV() As List(Of LotacaoAgentePublico)
        Try
            Dim lotacaoList As New List(Of LotacaoAgentePublico)
            ' Stays False until a row whose first cell is exactly "Município", so title rows above
            ' the header are never parsed as data; once True it is never reset.
            Dim cabecalho As Boolean = False

            ' MdiPrincipal.OpenFileDialog1.FileName must already hold the chosen path, so the
            ' dialog has to be shown before this runs.
            Dim fileCSV As New FileInfo(MdiPrincipal.OpenFileDialog1.FileName)
            ' The file is decoded with the system default encoding, so the accented "Município"
            ' header only matches when the file uses that encoding; otherwise no row is read as
            ' data and an empty list comes back.
            Dim MyReader As New FileIO.TextFieldParser(fileCSV.FullName, System.Text.Encoding.Default)
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.Delimiters = New String() {";"}
            ' Quoted cells may contain semicolons without being split.
            MyReader.HasFieldsEnclosedInQuotes = True

            While Not MyReader.EndOfData
                Try
                    ' A malformed line raises MalformedLineException, which the inner Catch
                    ' swallows, so that line is dropped and parsing goes on with the next one.
                    Dim currentRow As String() = MyReader.ReadFields()

                    If currentRow(0) = "Município" Then
                        cabecalho = True
                    ElseIf cabecalho And currentRow(0) <> "" Then
                        Dim lotacao As New LotacaoAgentePublico
                        ' A data row needs at least eight cells; a shorter one throws
                        ' IndexOutOfRangeException, which the inner Catch does not handle, so the
                        ' whole read falls to the outer Catch and returns Nothing.
                        lotacao.Municipio = currentRow(0)
                        lotacao.Entidade = currentRow(1)
                        lotacao.NomeAgente = currentRow(2)
                        ' Dots and hyphens are stripped, so 111.222.333-44 becomes 11122233344;
                        ' the AFPAI09 lookups and the matching in LerBase compare this digits-only
                        ' text.
                        lotacao.CPF = currentRow(3).Replace(".", "").Replace("-", "")
                        ' Both dates keep the cell text as typed; VerificaErros later treats an
                        ' empty cell as missing.
                        lotacao.DataExercicio = currentRow(4)
                        lotacao.DataLotacao = currentRow(5)
                        lotacao.NomeCargo = currentRow(6)
                        lotacao.NomeFuncao = currentRow(7)
                        ' The função name wins over the cargo name, as in the history of lotação.
                        If lotacao.NomeFuncao <> "" Then
                            lotacao.NomeCargoFuncao = lotacao.NomeFuncao
                        Else
                            lotacao.NomeCargoFuncao = lotacao.NomeCargo
                        End If

                        ' The agent's CHAPA in AFPAI09, Nothing when the CPF is not registered.
                        lotacao.Chapa = New HistoricoLotacaoBusiness().VerificaChapa(lotacao.CPF)

                        ' CDate parses the cell under the current culture and it is resent as
                        ' yyyy-MM-dd HH:mm:ss text, so a day-first dd/MM/yyyy cell becomes
                        ' yyyy-MM-dd 00:00:00. Unparsable text throws InvalidCastException and the
                        ' whole read returns Nothing. An empty cell is sent as "", and
                        ' VerificaErros turns that row Invalido whatever the count gives.
                        Dim DataExercicio As String = ""
                        If lotacao.DataExercicio <> "" Then
                            DataExercicio = CDate(lotacao.DataExercicio).ToString("yyyy-MM-dd HH:mm:ss")
                        End If
                        Dim DataLotacao As String = ""
                        If lotacao.DataLotacao <> "" Then
                            DataLotacao = CDate(lotacao.DataLotacao).ToString("yyyy-MM-dd HH:mm:ss")
                        End If

                        'Verifica no Banco a lotação do CPF com as mesmas datas e o mesmo cargo
                        Dim total As Integer = banco.Query(Of Integer)("SELECT COUNT (*) FROM LOTACAOAGP L" &
                            " LEFT JOIN AFPAI09 A9 ON L.CODEMP = A9.CODEMP AND L.CODFIRMA = A9.CODFIRMA AND L.CHAPA = A9.CHAPA" &
                            " LEFT JOIN AFPAI06 A6 ON L.CODEMP = A6.CODEMP AND L.CODFIRMA = A6.CODFIRMA AND L.FUNCAO = A6.CODFUN" &
                            " WHERE L.CODEMP = @CodEmp AND L.CODFIRMA = @CodFirma AND L.TPREGISTRO = 1 AND A9.CPF = @CPF" &
                            " AND L.DTEXERCICIO = @DataExercicio AND L.DTLOTACAO = @DataLotacao" &
                            " AND A6.DESCRICAO = @Cargo AND A6.ANO = @Ano AND A6.MES = @Mes",
                            New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .CPF = lotacao.CPF, .DataExercicio = DataExercicio,
                                      .DataLotacao = DataLotacao, .Cargo = lotacao.NomeCargoFuncao, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).FirstOrDefault

                        ' The LEFT JOINs behave as inner joins because the WHERE filters on A9 and
                        ' A6 columns, so a stored lotação counts only when its CHAPA carries this
                        ' CPF, both dates are equal, and its AFPAI06 name for CadSis.Ano and
                        ' CadSis.Mes equals NomeCargoFuncao under the database's collation.
                        If total = 0 Then
                            lotacao.Status = EnumHelper.Status.Inconsistente
                            lotacao.StatusDescricao = EnumHelper.Status.Inconsistente.ToString
                            lotacao.Image = My.Resources.cancel_blue
                            ' Nothing here resets CadSis.Total; it grows by one for each
                            ' Inconsistente row read.
                            CadSis.Total += 1
                        Else
                            ' One matching stored lotação or several give the same Enviado result.
                            lotacao.Status = EnumHelper.Status.Enviado
                            lotacao.StatusDescricao = EnumHelper.Status.Enviado.ToString
                            lotacao.Image = My.Resources.ok
                        End If

                        ' Only data rows are added, in file order; ArrumaGrid reorders them for
                        ' display.
                        lotacaoList.Add(lotacao)
                    End If
                Catch ex As FileIO.MalformedLineException
                End Try

                ' DoEvents lets the window repaint between lines. The progress bar advances once
                ' per line read, including title, header and malformed lines, so its Maximum has
                ' to cover the file's full line count.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            End While
            MyReader.Close()

            Application.DoEvents()
            MdiPrincipal.pbLoading.Visible = False
            Return lotacaoList
        Catch ex As Exception
            ' Any error other than a malformed line, such as a short row or an unparsable date,
            ' ends here with a message and Nothing, discarding the rows already read.
            MsgBox("Erro ao Ler CSV de Lotação de Agente Público. Favor informar a MILELOR Sistemas!", vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends to the list it receives, as Pendente, every lotação (TPREGISTRO = 1) of the current
    ''' company and firm whose agent is on the payroll of CadSis.Ano and CadSis.Mes, in a cargo or
    ''' função with GeraAudesp = 1, and that has no row with the same CPF, cargo and dates in it.
    ''' Returns Nothing on any error.
    ''' </summary>
    Public Function LerBase(ByVal lotacaoList As List(Of LotacaoAgentePublico)) As List(Of LotacaoAgentePublico)
        Try
            ' Dapper maps each aliased column onto the property of that name, and the dates arrive
            ' as database datetimes in the Object properties. The INNER JOIN on AFPAI07 keeps only
            ' agents with a payroll row for CadSis.Ano and CadSis.Mes; PensaoJudicial 'S' excludes
            ' an agent while NULL counts as not flagged.
            Dim lotacoes As List(Of LotacaoAgentePublico) = banco.Query(Of LotacaoAgentePublico)("SELECT A9.CHAPA AS Chapa, A9.CPF, A9.NOME AS NomeAgente," &
                " L.DTEXERCICIO AS DataExercicio, L.DTLOTACAO AS DataLotacao, A6.CODFUN AS CargoFuncao, A6.CodigoTCE, A6.DESCRICAO AS NomeCargoFuncao" &
                " FROM LOTACAOAGP L" &
                " INNER JOIN AFPAI09 A9 ON L.CODEMP = A9.CODEMP AND L.CODFIRMA = A9.CODFIRMA AND L.CHAPA = A9.CHAPA" &
                " INNER JOIN AFPAI07 A7 ON L.CODEMP = A7.CODEMP AND L.CODFIRMA = A7.CODFIRMA AND L.CHAPA = A7.CHAPA" &
                " INNER JOIN AFPAI06 A6 ON L.CODEMP = A6.CODEMP AND L.CODFIRMA = A6.CODFIRMA AND L.FUNCAO = A6.CODFUN AND A6.ANO = A7.ANO AND A6.MES = A7.MES" &
                " WHERE L.CODEMP = @CodEmp AND L.CODFIRMA = @CodFirma AND L.TPREGISTRO = 1 AND A7.ANO = @Ano AND A7.MES = @Mes" &
                " AND A6.GERAAUDESP = 1 AND ( A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL ) ORDER BY A9.NOME",
                New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).ToList

            ' The progress bar is rescaled to the number of stored lotações, one step per row
            ' below.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = lotacoes.Count

            For Each item As LotacaoAgentePublico In lotacoes
                ' Dates become short date text, as the CSV shows them.
                If Convert.ToString(item.DataExercicio) <> "" Then
                    ' ToShortDateString uses the current culture, so a stored row matches a CSV
                    ' row only when the file writes dates in that same short form; a cell written
                    ' differently leaves the stored row Pendente while the CSV row is already
                    ' Inconsistente.
                    item.DataExercicio = CDate(item.DataExercicio).ToShortDateString
                End If
                If Convert.ToString(item.DataLotacao) <> "" Then
                    item.DataLotacao = CDate(item.DataLotacao).ToShortDateString
                End If

                ' CPF is compared exactly, dates as text by late binding, and the cargo name
                ' ignoring case and outer spaces: CSV "Professor " and stored "PROFESSOR" with
                ' equal CPF and dates give cont 1, so nothing is added. lotacaoList grows inside
                ' this loop, so a stored row identical to one already added is skipped too. A
                ' Nothing NomeCargoFuncao on either side throws and the whole call returns
                ' Nothing.
                Dim cont As Integer = lotacaoList.Where(Function(x) x.CPF = item.CPF And x.NomeCargoFuncao.ToUpper.Trim = item.NomeCargoFuncao.ToUpper.Trim _
                                                        And x.DataExercicio = item.DataExercicio And x.DataLotacao = item.DataLotacao).Count
                If cont = 0 Then
                    item.Image = My.Resources.warning
                    ' Stored rows get CadSis.CodMunicipio and CadSis.NomeEntidade, while CSV rows
                    ' hold the file's Município and Entidade cell text.
                    item.Municipio = CadSis.CodMunicipio
                    item.Entidade = CadSis.NomeEntidade
                    item.Status = EnumHelper.Status.Pendente
                    item.StatusDescricao = EnumHelper.Status.Pendente.ToString
                    ' Added to the caller's own list, so the list passed in is changed even though
                    ' it is also returned.
                    lotacaoList.Add(item)
                End If

                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next
            MdiPrincipal.pbLoading.Visible = False

            Return lotacaoList
        Catch ex As Exception
            MsgBox("Erro ao Ler Base dos registros de Lotação de Agente Público. Favor informar a MILELOR Sistemas!", vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Shows the list in MdiPrincipal.CSVGridControl with the icon, name, CPF, both dates and the
    ''' cargo or função name visible and read-only, and every other property hidden.
    ''' </summary>
    Public Shared Sub ArrumaGrid(ByVal lotacaoList As List(Of LotacaoAgentePublico))
        ' Clearing columns and data source first makes the grid regenerate its columns from the
        ' properties on the next binding; every Columns("...") lookup below relies on a column
        ' named exactly after a property, so renaming one makes that lookup fail.
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()

        ' Rows are ordered by Status (0 Invalido, 1 Inconsistente, 2 Pendente, 3 Enviado), then by
        ' name, so problems come first. ToList hands the grid a new list of the same objects, so
        ' rows added to lotacaoList later reach the grid only when this Sub runs again.
        MdiPrincipal.CSVGridControl.DataSource = lotacaoList.OrderBy(Function(x) x.Status).ThenBy(Function(x) x.NomeAgente).ToList

        ' The Image column holds the status icon set by LerCSV or LerBase, kept narrow and fixed.
        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True

        MdiPrincipal.CSVGridView.Columns("Municipio").Visible = False
        MdiPrincipal.CSVGridView.Columns("Entidade").Visible = False
        MdiPrincipal.CSVGridView.Columns("Chapa").Visible = False
        MdiPrincipal.CSVGridView.Columns("NomeCargo").Visible = False
        MdiPrincipal.CSVGridView.Columns("NomeFuncao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CargoFuncao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Visible = False

        MdiPrincipal.CSVGridView.Columns("NomeAgente").Caption = "Nome"
        MdiPrincipal.CSVGridView.Columns("NomeAgente").Width = 250
        MdiPrincipal.CSVGridView.Columns("NomeAgente").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NomeAgente").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CPF").Caption = "CPF"
        MdiPrincipal.CSVGridView.Columns("CPF").Width = 100
        MdiPrincipal.CSVGridView.Columns("CPF").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CPF").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataExercicio").Caption = "Data de Exercício"
        MdiPrincipal.CSVGridView.Columns("DataExercicio").Width = 110
        MdiPrincipal.CSVGridView.Columns("DataExercicio").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataExercicio").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataLotacao").Caption = "Data de Lotação"
        MdiPrincipal.CSVGridView.Columns("DataLotacao").Width = 110
        MdiPrincipal.CSVGridView.Columns("DataLotacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataLotacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("NomeCargoFuncao").Caption = "Cargo / Função"
        MdiPrincipal.CSVGridView.Columns("NomeCargoFuncao").Width = 250
        MdiPrincipal.CSVGridView.Columns("NomeCargoFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NomeCargoFuncao").OptionsColumn.AllowMove = False

        ' Status stays hidden although it drives the ordering; the icon shows it instead.
        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Visible = False
    End Sub

    ''' <summary>
    ''' Rebuilds CadSis.dtErro and CadSis.dtInconsistentes. A record missing the CPF, a date or
    ''' the cargo becomes Invalido; the remaining Inconsistente records go to dtInconsistentes.
    ''' </summary>
    Public Function VerificaErros(ByVal lotacaoList As List(Of LotacaoAgentePublico)) As Boolean
        Try
            Dim Erro As String = ""

            ' Both tables are recreated on every call, so a previous check's results are discarded
            ' rather than merged.
            CadSis.dtInconsistentes = New DataTable
            CadSis.dtInconsistentes.Columns.Add("NomeAgente")
            CadSis.dtInconsistentes.Columns.Add("CPF")
            CadSis.dtInconsistentes.Columns.Add("DTLOTACAO")
            CadSis.dtInconsistentes.Columns.Add("DTEXERCICIO")
            CadSis.dtInconsistentes.Columns.Add("CARGO")
            CadSis.dtErro = New DataTable
            CadSis.dtErro.Columns.Add("Codigo")
            CadSis.dtErro.Columns.Add("Descricao")
            CadSis.dtErro.Columns.Add("Erro")

            For Each item As LotacaoAgentePublico In lotacaoList
                Erro = ""
                ' In Visual Basic Nothing = "" is True, so a Nothing CPF or cargo name counts as
                ' empty; Convert.ToString likewise turns a Nothing date into "".
                If item.CPF = "" Then Erro &= ", CPF"
                If Convert.ToString(item.DataExercicio) = "" Then Erro &= ", Data de Exercício"
                If Convert.ToString(item.DataLotacao) = "" Then Erro &= ", Data de Lotação"
                If item.NomeCargoFuncao = "" Then Erro &= ", Cargo / Função"

                If Erro <> "" Then
                    Dim rowerro As DataRow = CadSis.dtErro.NewRow()
                    rowerro("Codigo") = item.CPF
                    rowerro("Descricao") = item.NomeAgente
                    ' Substring(2) drops the leading ", ": a record missing the CPF and the Data
                    ' de Lotação gets "CPF, Data de Lotação".
                    rowerro("Erro") = Erro.Substring(2)
                    CadSis.dtErro.Rows.Add(rowerro)

                    ' Invalido replaces the status set by LerCSV or LerBase, so such a record
                    ' never reaches dtInconsistentes; its Image and CadSis.Total are left
                    ' unchanged.
                    item.Status = EnumHelper.Status.Invalido
                    item.StatusDescricao = EnumHelper.Status.Invalido.ToString
                ElseIf item.Status = EnumHelper.Status.Inconsistente Then
                    Dim rowInconsistente As DataRow = CadSis.dtInconsistentes.NewRow()
                    rowInconsistente("NomeAgente") = item.NomeAgente
                    rowInconsistente("CPF") = item.CPF
                    rowInconsistente("DTLOTACAO") = item.DataLotacao
                    rowInconsistente("DTEXERCICIO") = item.DataExercicio
                    rowInconsistente("CARGO") = item.NomeCargoFuncao
                    CadSis.dtInconsistentes.Rows.Add(rowInconsistente)
                End If
            Next

            ' True means the check finished, not that nothing was wrong; problems are reported
            ' only through CadSis.dtErro and CadSis.dtInconsistentes.
            Return True
        Catch ex As Exception
            MsgBox("Erro ao Verificar registros de Lotação de Agente Público. Favor informar a MILELOR Sistemas!", vbCritical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The CHAPA of AFPAI09 that has both this CPF and this CHAPA, or 0 when there is none.
    ''' </summary>
    Public Function VerificaChapa(ByVal CPF As String, ByVal Chapa As Object) As Integer
        ' The query returns the same CHAPA it was given, so a nonzero result only confirms that
        ' this CPF and CHAPA pair exists for the current company and firm.
        Return banco.Query(Of Integer)("SELECT CHAPA FROM AFPAI09 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND CPF = @CPF AND CHAPA = @Chapa",
            New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .CPF = CPF, .Chapa = Chapa}).FirstOrDefault
    End Function

    ''' <summary>
    ''' Writes the lotação (TPREGISTRO = 1) for the current company and firm, in the cargo or função
    ''' found by name. Faixa salarial and função de governo are left for the payroll user. Returns
    ''' False on any error without a message.
    ''' </summary>
    Public Function Insert(ByVal lotacao As LotacaoAgentePublico) As Boolean
        Try
            ' The cargo or função is looked up by NomeCargoFuncao, the same name LerCSV matched
            ' against AFPAI06, and the result is stored as FUNCAO.
            Dim funcao As Integer = New CargoBusiness().VerificaCargo(lotacao.NomeCargoFuncao)

            ' @Inclusao fills both DTINCLUSAO and DataHora, so they hold the same instant.
            ' TPREGISTRO is written as 1, the value LerCSV and LerBase filter on, so the row is
            ' found by the next read. CDate on an empty date throws, so a record that
            ' VerificaErros marks Invalido for a missing date is not inserted.
            banco.Execute("INSERT INTO LOTACAOAGP (CODEMP,CODFIRMA,DTINCLUSAO,CHAPA,FUNCAO,TPREGISTRO,DTEXERCICIO,DTLOTACAO,Usuario,Maquina,DataHora) VALUES (@CodEmp,@CodFirma,@Inclusao,@Chapa,@Funcao,1,@DataExercicio,@DataLotacao,@Usuario,@Maquina,@Inclusao)",
                New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Inclusao = Now, .Chapa = lotacao.Chapa, .Funcao = funcao,
                          .DataExercicio = CDate(lotacao.DataExercicio), .DataLotacao = CDate(lotacao.DataLotacao),
                          .Usuario = CadSis.USUARIO, .Maquina = Environment.MachineName})
            Return True
        Catch ex As Exception
            ' No message or detail comes back, so the caller only learns that the insert failed.
            Return False
        End Try
    End Function

End Class
