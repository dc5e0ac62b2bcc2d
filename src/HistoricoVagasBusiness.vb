' Imports a semicolon-delimited vacancy-history CSV into HistoricoVaga objects and reconciles them
' with the HistoricoVagas table. It then shows the combined list in a grid, checks required fields
' and writes single records. LerCSV builds the list and marks each row Enviado or Inconsistente by
' looking it up in the database. LerBase takes that same list, appends database rows the file does
' not contain as Pendente, and returns it. VerificaErro then fills CadSis.dtErro and
' CadSis.dtInconsistentes. The methods share state through CadSis (year, month, company, firm,
' entity, Modo, Total), the MdiPrincipal controls (file dialog, progress bar, loading indicator,
' grid) and the banco connection.
Imports System.IO
Imports System.Text


''' <summary>
''' Each method reads the current company, firm, year and month from CadSis instead of taking them
''' as arguments, so CadSis must be filled before any call.
''' </summary>
Public Class HistoricoVagasBusiness : Inherits Connection

    ''' <summary>
    ''' Builds an empty table schema. Only Image is typed (Bitmap); every other column defaults to
    ''' String. Its columns are not the same as the HistoricoVaga properties that ArrumaGrid
    ''' configures: it has Municipio through Status but no CodigoTCE or StatusDescricao.
    ''' </summary>
    Public Function TabelaGrid() As DataTable
        Dim tabela As New DataTable
        tabela.Columns.Add("Image", GetType(Bitmap))
        tabela.Columns.Add("Municipio")
        tabela.Columns.Add("CodigoEntidade")
        tabela.Columns.Add("NomeEntidade")
        tabela.Columns.Add("CodigoCargo")
        tabela.Columns.Add("NomeCargo")
        tabela.Columns.Add("Alteracao")
        tabela.Columns.Add("Quantidade")
        tabela.Columns.Add("Data")
        tabela.Columns.Add("FundamentoLegal")
        tabela.Columns.Add("AtoNormativo")
        tabela.Columns.Add("Ano")
        tabela.Columns.Add("TipoNorma")
        tabela.Columns.Add("Status")
        Return tabela
    End Function

#Region "Importar CSV"
    ''' <summary>
    ''' Returns one HistoricoVaga per data row of the file chosen in MdiPrincipal.OpenFileDialog1,
    ''' or Nothing if any unhandled error occurs. For each row, blank cells become "N/A" and text
    ''' values are mapped to codes. The cargo code is reduced to an integer. The row is then looked
    ''' up in HistoricoVagas to set its status, icon and StatusDescricao.
    ''' </summary>
    Public Function LerCSV() As List(Of HistoricoVaga)
        Try
            Dim historicoVagaList As New List(Of HistoricoVaga)
            ' A single instance is filled field by field and replaced only after it has been added
            ' to the list, so a row that throws midway leaves a partly filled object that is then
            ' discarded.
            Dim historicoVaga As New HistoricoVaga
            Dim fileToUpload As New FileInfo(MdiPrincipal.OpenFileDialog1.FileName)
            ' Encoding.Default reads the file in the system's default code page, which the
            ' accented header "Município" and values such as "Não" or "Criação de vaga" must
            ' survive for the exact comparisons below to match.
            Dim MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(fileToUpload.FullName, System.Text.Encoding.Default)
            MyReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            MyReader.Delimiters = New String() {";"}
            ' With quoted fields enabled, a cell such as "Lei; parágrafo único" stays one field
            ' instead of shifting every later column index.
            MyReader.HasFieldsEnclosedInQuotes = True

            While Not MyReader.EndOfData
                ' Only MalformedLineException is handled per line. Any other exception aborts the
                ' whole import through the outer Catch and returns Nothing. Examples are an
                ' unparseable date, a non-numeric code, or a row with fewer than 11 fields.
                Try

                    ' Fixed column order: 0 municipality, 1 entity name, 2 cargo code, 3 cargo
                    ' name, 4 alteration, 5 quantity, 6 date, 7 legal basis, 8 act number, 9 act
                    ' year, 10 norm type. CodigoEntidade is not read from the file.
                    Dim currentRow As String() = MyReader.ReadFields()
                    ' Skips the header row (first cell "Município") and any row whose first cell
                    ' is empty. Skipped rows still advance the progress bar below.
                    If currentRow(0) <> "Município" And currentRow(0) <> "" Then
                        historicoVaga.Municipio = currentRow(0)
                        If historicoVaga.Municipio = "" Then
                            historicoVaga.Municipio = "N/A"
                        End If
                        historicoVaga.NomeEntidade = currentRow(1)
                        If historicoVaga.NomeEntidade = "" Then
                            historicoVaga.NomeEntidade = "N/A"
                        End If
                        historicoVaga.CodigoCargo = currentRow(2)
                        If historicoVaga.CodigoCargo = "" Then
                            historicoVaga.CodigoCargo = "N/A"
                        End If
                        historicoVaga.NomeCargo = currentRow(3)
                        If historicoVaga.NomeCargo = "" Then
                            historicoVaga.NomeCargo = "N/A"
                        End If
                        historicoVaga.Alteracao = currentRow(4)
                        If historicoVaga.Alteracao = "" Then
                            historicoVaga.Alteracao = "N/A"
                        End If
                        historicoVaga.Quantidade = currentRow(5)
                        If historicoVaga.Quantidade = "" Then
                            historicoVaga.Quantidade = "N/A"
                        End If
                        historicoVaga.Data = currentRow(6)
                        If historicoVaga.Data = "" Then
                            historicoVaga.Data = "N/A"
                        End If
                        historicoVaga.Fundamento = currentRow(7)
                        If historicoVaga.Fundamento = "" Then
                            historicoVaga.Fundamento = "N/A"
                        End If
                        historicoVaga.Ato = currentRow(8)
                        If historicoVaga.Ato = "" Then
                            historicoVaga.Ato = "N/A"
                        End If
                        historicoVaga.Ano = currentRow(9)
                        If historicoVaga.Ano = "" Then
                            historicoVaga.Ano = "N/A"
                        End If
                        historicoVaga.TipoNorma = currentRow(10)
                        If historicoVaga.TipoNorma = "" Then
                            historicoVaga.TipoNorma = "N/A"
                        End If

                        ' Turns the norm-type text into its numeric code as text, for example
                        ' "Decreto" into "3". "N/A" and any unlisted text come back unchanged.
                        historicoVaga.TipoNorma = BuscaTipoNorma(historicoVaga.TipoNorma)

                        ' "Sim" becomes "1" and "Não" becomes "0". "N/A" and any other text are
                        ' kept as written, which VerificaErro later treats as a present but non-1
                        ' basis.
                        If historicoVaga.Fundamento = "Sim" Then
                            historicoVaga.Fundamento = "1"
                        End If

                        If historicoVaga.Fundamento = "Não" Then
                            historicoVaga.Fundamento = "0"
                        End If

                        ' Converts the alteration text to the code "1" to "4" that the lookups
                        ' compare against H.TipoAlteracao. An unlisted text is passed through and
                        ' then matches no stored code.
                        If historicoVaga.Alteracao <> "N/A" Then
                            historicoVaga.Alteracao = Alteracao(historicoVaga.Alteracao)
                        End If

                        ' dataFormat is used only in the lookups below, while historicoVaga.Data
                        ' keeps the raw cell text. The "/" and ":" in the pattern are the current
                        ' culture's separators, and the text starts with a space. For example, a
                        ' cell parsed as 15 March 2024 gives " 2024/03/15 00:00:00". An empty cell
                        ' ("N/A") gives "", which matches no row.
                        Dim dataFormat As String = If(historicoVaga.Data <> "N/A", CDate(historicoVaga.Data).ToString(" yyyy/MM/dd HH:mm:ss"), "")

                        Dim posicao As Integer
                        ' Keeps only the part before the first hyphen. For example,
                        ' "123-Professor" gives posicao 4, Mid returns "123", and Convert.ToInt32
                        ' yields 123. A code without a hyphen is converted whole.
                        posicao = InStr(historicoVaga.CodigoCargo, "-")
                        If posicao <> 0 Then
                            historicoVaga.CodigoCargo = Mid(historicoVaga.CodigoCargo, 1, posicao - 1)

                        End If
                        ' The numeric form is stored back so the code can be concatenated into the
                        ' SQL below as a number and later compared with CInt in LerBase and
                        ' ArrumaGrid.
                        historicoVaga.CodigoCargo = Convert.ToInt32(historicoVaga.CodigoCargo)

                        ' Counts stored rows for the current company with the same internal
                        ' function code (H.CodFun), date and alteration type. AFPAI06 is joined
                        ' for the CadSis year and month. From 2025 on, rows with PROVIMENTO 4 are
                        ' excluded. Any count above zero marks the row Enviado.
                        Dim TotGeral As Integer
                        'Verifica no Banco se já existe esse registro, através do CodEmp, CodFun, data do histórico e TipoAlteracao
                        If CadSis.Ano < 2025 Then
                            TotGeral = Dapper.SqlMapper.Query(Of Integer)(banco, "SELECT COUNT (*) FROM HistoricoVagas H LEFT JOIN AFPAI06 A6 ON H.CodEmp = A6.CODEMP AND H.CodFirma = A6.CODFIRMA AND H.CodFun = A6.CODFUN AND A6.ANO = " & CadSis.Ano & " AND A6.MES = " & CadSis.Mes & " WHERE H.CodEmp = " & CadSis.CodEmp & " AND H.CodFun = " & historicoVaga.CodigoCargo & " AND isnull(H.datahistorico, H.Data) = '" & dataFormat & "' AND H.TipoAlteracao = @Alteracao", New With {.Alteracao = historicoVaga.Alteracao}).FirstOrDefault
                        Else
                            TotGeral = Dapper.SqlMapper.Query(Of Integer)(banco, "SELECT COUNT (*) FROM HistoricoVagas H LEFT JOIN AFPAI06 A6 ON H.CodEmp = A6.CODEMP AND H.CodFirma = A6.CODFIRMA AND H.CodFun = A6.CODFUN AND A6.ANO = " & CadSis.Ano & " AND A6.MES = " & CadSis.Mes & " WHERE H.CodEmp = " & CadSis.CodEmp & " AND H.CodFun = " & historicoVaga.CodigoCargo & " AND isnull(H.datahistorico, H.Data) = '" & dataFormat & "' AND H.TipoAlteracao = @Alteracao AND PROVIMENTO <> 4", New With {.Alteracao = historicoVaga.Alteracao}).FirstOrDefault
                        End If

                        ' When the internal code finds nothing, the same code is tried as
                        ' A6.CodigoTCE. Here only a count of exactly 1 means Enviado. Zero or
                        ' several matches make the row Inconsistente.
                        If TotGeral = 0 Then
                            'Verifica no Banco procurando pelo CodigoTCE
                            If CadSis.Ano < 2025 Then
                                TotGeral = Dapper.SqlMapper.Query(Of Integer)(banco, "SELECT COUNT (*) FROM HistoricoVagas H LEFT JOIN AFPAI06 A6 ON H.CodEmp = A6.CODEMP AND H.CodFirma = A6.CODFIRMA AND H.CodFun = A6.CODFUN AND A6.ANO = " & CadSis.Ano & " AND A6.MES = " & CadSis.Mes & " WHERE H.CodEmp = " & CadSis.CodEmp & " AND A6.CodigoTCE = " & historicoVaga.CodigoCargo & " AND isnull(H.datahistorico, H.Data) = '" & dataFormat & "' AND H.TipoAlteracao = @Alteracao", New With {.Alteracao = historicoVaga.Alteracao}).FirstOrDefault
                            Else
                                TotGeral = Dapper.SqlMapper.Query(Of Integer)(banco, "SELECT COUNT (*) FROM HistoricoVagas H LEFT JOIN AFPAI06 A6 ON H.CodEmp = A6.CODEMP AND H.CodFirma = A6.CODFIRMA AND H.CodFun = A6.CODFUN AND A6.ANO = " & CadSis.Ano & " AND A6.MES = " & CadSis.Mes & " WHERE H.CodEmp = " & CadSis.CodEmp & " AND A6.CodigoTCE = " & historicoVaga.CodigoCargo & " AND isnull(H.datahistorico, H.Data) = '" & dataFormat & "' AND H.TipoAlteracao = @Alteracao AND PROVIMENTO <> 4", New With {.Alteracao = historicoVaga.Alteracao}).FirstOrDefault
                            End If


                            If TotGeral = 1 Then
                                historicoVaga.Status = EnumHelper.Status.Enviado
                                historicoVaga.StatusDescricao = EnumHelper.Status.Enviado.ToString
                                historicoVaga.Image = My.Resources.ok
                            Else
                                historicoVaga.Status = EnumHelper.Status.Inconsistente
                                historicoVaga.StatusDescricao = EnumHelper.Status.Inconsistente.ToString
                                historicoVaga.Image = My.Resources.cancel_blue
                                ' CadSis.Total counts inconsistent rows. Both branches amount to
                                ' adding one, and this method never resets it, so the count
                                ' carries over between imports unless the caller clears it.
                                If CadSis.Total = 0 Then
                                    CadSis.Total = 1
                                Else
                                    CadSis.Total += 1
                                End If
                            End If
                        Else
                            historicoVaga.Status = EnumHelper.Status.Enviado
                            historicoVaga.StatusDescricao = EnumHelper.Status.Enviado.ToString
                            historicoVaga.Image = My.Resources.ok
                        End If


                        ' The list keeps a reference, so a fresh instance must be created next.
                        ' Otherwise every later row would overwrite the object already stored.
                        historicoVagaList.Add(historicoVaga)
                        historicoVaga = New HistoricoVaga

                    End If
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    ' A malformed line is skipped and the import continues. The debugger breaks
                    ' only when one is attached.
                    If Debugger.IsAttached Then Debugger.Break()
                End Try
                ' DoEvents lets the form repaint the progress bar during a long import. The bar
                ' advances once per record read, including the header, skipped rows and malformed
                ' lines.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            End While
            MyReader.Close()
            Application.DoEvents()
            ' Only the success path hides the loading indicator. The Catch below returns Nothing
            ' without reaching this line.
            MdiPrincipal.pbLoading.Visible = False
            Return historicoVagaList
        Catch ex As Exception

            ' Callers receive Nothing here and must check for it before passing the result to
            ' LerBase or ArrumaGrid.
            MsgBox("Erro ao Ler CSV do Histórico de Vagas. Favor informar a MILELOR Sistemas!", vbCritical)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Has no declared return type, so it returns Object. Assigning an integer to the String
    ''' parameter stores its text, so "Lei" yields "6" and "Convênio" yields "20". Comparisons are
    ''' exact and whole-string, so extra spaces or different wording leave the input unchanged.
    ''' </summary>
    Public Function BuscaTipoNorma(ByVal TipoNorma As String)

        If TipoNorma = "Constituição Estadual" Then
            TipoNorma = 1
        ElseIf TipoNorma = "Constituição Federal" Then
            TipoNorma = 2
        ElseIf TipoNorma = "Decreto" Then
            TipoNorma = 3
        ElseIf TipoNorma = "Emenda Constitucional" Then
            TipoNorma = 4
        ElseIf TipoNorma = "Instruções" Then
            TipoNorma = 5
        ElseIf TipoNorma = "Lei" Then
            TipoNorma = 6
        ElseIf TipoNorma = "Lei complementar" Then
            TipoNorma = 7
        ElseIf TipoNorma = "Portaria" Then
            TipoNorma = 8
        ElseIf TipoNorma = "Regime Interno" Then
            TipoNorma = 9
        ElseIf TipoNorma = "Decreto Lei" Then
            TipoNorma = 10
        ElseIf TipoNorma = "Atos da mesa" Then
            TipoNorma = 11
        ElseIf TipoNorma = "Lei orgânica" Then
            TipoNorma = 12
        ElseIf TipoNorma = "Estatuto" Then
            TipoNorma = 13
        ElseIf TipoNorma = "Emenda Constitucional" Then
            TipoNorma = 14
        ElseIf TipoNorma = "Resolução" Then
            TipoNorma = 15
        ElseIf TipoNorma = "Medida Provisória" Then
            TipoNorma = 16
        ElseIf TipoNorma = "Acordo Coletivo de Trabalho (empresas)" Then
            TipoNorma = 17
        ElseIf TipoNorma = "Convenção" Then
            TipoNorma = 18
        ElseIf TipoNorma = "Ordem de Serviço" Then
            TipoNorma = 19
        ElseIf TipoNorma = "Convênio" Then
            TipoNorma = 20
        End If

        Return TipoNorma
    End Function
#End Region

    ''' <summary>
    ''' Loads every HistoricoVagas row for the current company and firm whose function is flagged
    ''' GeraAudesp = 1 in AFPAI06 for the CadSis year and month. From 2025 on, PROVIMENTO 4 is
    ''' excluded. Each database row missing from historicoVagaList is appended to that same list as
    ''' Pendente, and the list is returned. On error it returns Nothing.
    ''' </summary>
    Public Function LerBase(ByVal historicoVagaList As List(Of HistoricoVaga)) As List(Of HistoricoVaga)
        Try
            Dim historicoVagas As New List(Of HistoricoVaga)

            If CadSis.Ano < 2025 Then
                ' Although AFPAI06 is LEFT JOINed, the WHERE condition on A6.GeraAudesp drops rows
                ' with no AFPAI06 match, so only functions present for that year and month are
                ' loaded. The column aliases map the table onto HistoricoVaga properties: H.ATO
                ' becomes Fundamento and H.NumeroAto becomes Ato.
                historicoVagas = Dapper.SqlMapper.Query(Of HistoricoVaga)(banco, "SELECT H.codfun as CodigoCargo, A6.CodigoTCE, A6.Descricao as NomeCargo, H.TipoAlteracao as Alteracao,H.Vagas as Quantidade,isnull(H.DATAHISTORICO, H.data) as Data, H.NumeroAto as Ato, H.AnoAto as Ano, H.TipoAto as TipoNorma, H.ATO AS Fundamento  FROM HistoricoVagas H LEFT JOIN AFPAI06 A6 ON H.CodFun = A6.CODFUN AND A6.CODEMP = H.CodEmp AND A6.CODFIRMA = H.CodFirma AND A6.ANO = " & CadSis.Ano & " AND A6.MES = " & CadSis.Mes & " WHERE H.codemp = " & CadSis.CodEmp & " AND H.codfirma = " & CadSis.CodFirma & " AND A6.GeraAudesp = 1").ToList
            Else
                historicoVagas = Dapper.SqlMapper.Query(Of HistoricoVaga)(banco, "SELECT H.codfun as CodigoCargo, A6.CodigoTCE, A6.Descricao as NomeCargo, H.TipoAlteracao as Alteracao,H.Vagas as Quantidade,isnull(H.DATAHISTORICO, H.data) as Data, H.NumeroAto as Ato, H.AnoAto as Ano, H.TipoAto as TipoNorma, H.ATO AS Fundamento  FROM HistoricoVagas H LEFT JOIN AFPAI06 A6 ON H.CodFun = A6.CODFUN AND A6.CODEMP = H.CodEmp AND A6.CODFIRMA = H.CodFirma AND A6.ANO = " & CadSis.Ano & " AND A6.MES = " & CadSis.Mes & " WHERE H.codemp = " & CadSis.CodEmp & " AND H.codfirma = " & CadSis.CodFirma & " AND A6.GeraAudesp = 1 AND PROVIMENTO <> 4").ToList
            End If


            ' The progress bar is rescaled to the number of database rows, one step per row in the
            ' loop below.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = historicoVagas.Count


            For Each historicoVaga As HistoricoVaga In historicoVagas
                ' The stored date becomes a short date string in the current culture because the
                ' match below compares dates as text. Under a dd/MM/yyyy culture, 15 March 2024
                ' becomes "15/03/2024". A CSV cell "15/03/2024" then matches, while "15/3/2024" or
                ' "2024-03-15" does not.
                If Convert.ToString(historicoVaga.Data) <> "" Then
                    historicoVaga.Data = CDate(historicoVaga.Data).ToShortDateString
                End If

                'Verifica se o Registro existe para a Entidade POR Codigo do Cargo
                If CadSis.CodEmp = 15 Then
                    Dim codigo = ""

                    ' The TCE code is preferred when present, since that is the code the file may
                    ' carry. The internal function code is the fallback.
                    If IsNothing(historicoVaga.CodigoTCE) OrElse historicoVaga.CodigoTCE = "" Then
                        codigo = historicoVaga.CodigoCargo
                    Else
                        codigo = historicoVaga.CodigoTCE
                    End If


                    ' A row counts as present when the code, the entity name (ignoring case,
                    ' against CadSis.NomeEntidade), the alteration code and the date text all
                    ' match. Rows appended earlier in this loop take part too. A second database
                    ' row with the same internal code, type and date, and no TCE code, therefore
                    ' matches the first one and is not added twice.
                    Dim cont = historicoVagaList.Where(Function(x) ((x.CodigoCargo = codigo And x.NomeEntidade.ToUpper = CadSis.NomeEntidade.ToUpper) And x.Alteracao = historicoVaga.Alteracao And Convert.ToString(x.Data) = Convert.ToString(historicoVaga.Data))).Count

                    If cont = 0 Then
                        historicoVaga.Image = My.Resources.warning
                        historicoVaga.Municipio = CadSis.CodMunicipio
                        historicoVaga.CodigoEntidade = CadSis.CodEntidade
                        historicoVaga.NomeEntidade = CadSis.NomeEntidade
                        ' The database stores the legal basis in H.ATO. Any non-empty value
                        ' becomes 1 and an empty or null one becomes 0, matching the "1"/"0" codes
                        ' LerCSV produces from Sim and Não.
                        historicoVaga.Fundamento = IIf(Convert.ToString(historicoVaga.Fundamento) <> "", 1, 0)
                        historicoVaga.Status = EnumHelper.Status.Pendente
                        historicoVaga.StatusDescricao = EnumHelper.Status.Pendente.ToString
                        historicoVagaList.Add(historicoVaga)

                    End If
                End If

                If CadSis.CodEmp <> 15 Then
                    ' CInt is applied to every code in the list. A non-numeric code in either list
                    ' throws, and the outer Catch returns Nothing. IIf evaluates both arguments
                    ' before choosing, which is harmless here because both are plain property
                    ' reads.
                    Dim cont = historicoVagaList.Where(Function(x) ((CInt(x.CodigoCargo) = CInt(IIf(String.IsNullOrEmpty(historicoVaga.CodigoTCE), historicoVaga.CodigoCargo, historicoVaga.CodigoTCE)) And x.NomeEntidade.ToUpper = CadSis.NomeEntidade.ToUpper) And x.Alteracao = historicoVaga.Alteracao And Convert.ToString(x.Data) = Convert.ToString(historicoVaga.Data))).Count
                    If cont = 0 Then
                        historicoVaga.Image = My.Resources.warning
                        historicoVaga.Municipio = CadSis.CodMunicipio
                        historicoVaga.CodigoEntidade = CadSis.CodEntidade
                        historicoVaga.NomeEntidade = CadSis.NomeEntidade
                        historicoVaga.Fundamento = IIf(Convert.ToString(historicoVaga.Fundamento) <> "", 1, 0)
                        historicoVaga.Status = EnumHelper.Status.Pendente
                        historicoVaga.StatusDescricao = EnumHelper.Status.Pendente.ToString
                        historicoVagaList.Add(historicoVaga)
                    End If
                End If


                ' Advances once per database row, matching the maximum set before the loop.
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next
            MdiPrincipal.pbLoading.Visible = False


            Return historicoVagaList
        Catch ex As Exception
            MsgBox("Erro ao Ler Base dos registros do Histórico de Vagas. Favor informar a MILELOR Sistemas!", vbCritical)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Rebinds the grid to the given list and configures its columns. Clearing the columns and the
    ''' data source first makes the grid build one column per HistoricoVaga property when the new
    ''' source is set. Every Columns("...") lookup that follows depends on those generated names, so
    ''' renaming a property breaks the matching lines.
    ''' </summary>
    Public Shared Sub ArrumaGrid(ByVal historicoVagaList As List(Of HistoricoVaga))
        MdiPrincipal.HistoricoGridView.Columns.Clear()
        MdiPrincipal.HistoricoGridControl.DataSource = Nothing
        MdiPrincipal.HistoricoGridControl.RefreshDataSource()
        MdiPrincipal.HistoricoGridView.RefreshData()

        ' The grid gets a sorted copy, ordered by Status (enum order) and then by numeric code.
        ' CInt throws if any CodigoCargo is not numeric. Rows added to historicoVagaList later do
        ' not appear until this method runs again.
        MdiPrincipal.HistoricoGridControl.DataSource = historicoVagaList.OrderBy(Function(x) x.Status).ThenBy(Function(x) CInt(x.CodigoCargo)).ToList
        ' The status icon column is fixed at 25 pixels, has no caption, and cannot be edited,
        ' moved, sized, sorted, grouped or filtered.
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

        ' Municipio, CodigoEntidade, NomeEntidade, Quantidade, Fundamento, TipoNorma, Status and
        ' StatusDescricao stay in the bound data but are hidden. Only the icon, codes, cargo name,
        ' alteration, date, act and year are shown.
        MdiPrincipal.HistoricoGridView.Columns("Municipio").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("Municipio").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("Municipio").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("Municipio").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Municipio").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("CodigoEntidade").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("CodigoEntidade").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("CodigoEntidade").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("CodigoEntidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("CodigoEntidade").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("NomeEntidade").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("NomeEntidade").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("NomeEntidade").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("NomeEntidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("NomeEntidade").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("CodigoCargo").Caption = "Código"
        MdiPrincipal.HistoricoGridView.Columns("CodigoCargo").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("CodigoCargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("CodigoCargo").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("CodigoTCE").Caption = "Código TCE"
        MdiPrincipal.HistoricoGridView.Columns("CodigoTCE").Width = 100
        MdiPrincipal.HistoricoGridView.Columns("CodigoTCE").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("CodigoTCE").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("NomeCargo").Caption = "Cargo"
        MdiPrincipal.HistoricoGridView.Columns("NomeCargo").Width = 400
        MdiPrincipal.HistoricoGridView.Columns("NomeCargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("NomeCargo").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Alteracao").Caption = "Alteração"
        MdiPrincipal.HistoricoGridView.Columns("Alteracao").Width = 200
        MdiPrincipal.HistoricoGridView.Columns("Alteracao").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Alteracao").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Quantidade").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("Quantidade").Width = 30
        MdiPrincipal.HistoricoGridView.Columns("Quantidade").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("Quantidade").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Quantidade").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Data").Caption = "Data"
        MdiPrincipal.HistoricoGridView.Columns("Data").Width = 200
        MdiPrincipal.HistoricoGridView.Columns("Data").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Data").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Fundamento").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("Fundamento").Width = 30
        MdiPrincipal.HistoricoGridView.Columns("Fundamento").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("Fundamento").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Fundamento").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Ato").Caption = "Ato"
        MdiPrincipal.HistoricoGridView.Columns("Ato").Width = 180
        MdiPrincipal.HistoricoGridView.Columns("Ato").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Ato").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Ano").Caption = "Ano"
        MdiPrincipal.HistoricoGridView.Columns("Ano").Width = 150
        MdiPrincipal.HistoricoGridView.Columns("Ano").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Ano").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("TipoNorma").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("TipoNorma").Width = 30
        MdiPrincipal.HistoricoGridView.Columns("TipoNorma").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("TipoNorma").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("TipoNorma").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("Status").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("Status").Width = 30
        MdiPrincipal.HistoricoGridView.Columns("Status").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("Status").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("Status").OptionsColumn.AllowMove = False

        MdiPrincipal.HistoricoGridView.Columns("StatusDescricao").Caption = ""
        MdiPrincipal.HistoricoGridView.Columns("StatusDescricao").Width = 30
        MdiPrincipal.HistoricoGridView.Columns("StatusDescricao").Visible = False
        MdiPrincipal.HistoricoGridView.Columns("StatusDescricao").OptionsColumn.AllowEdit = False
        MdiPrincipal.HistoricoGridView.Columns("StatusDescricao").OptionsColumn.AllowMove = False

    End Sub

    ''' <summary>
    ''' Rebuilds CadSis.dtErro and CadSis.dtInconsistentes from scratch on every call, discarding
    ''' earlier contents. Each item with a missing required field is listed in dtErro and marked
    ''' Invalido. Each complete item still marked Inconsistente is copied to dtInconsistentes.
    ''' Returns True even when errors were found, and False only when an exception occurs.
    ''' </summary>
    Public Function VerificaErro(ByVal historicoVagasList As List(Of HistoricoVaga)) As Boolean
        Try


            ' Holds the comma-separated list of missing fields for the current item. Missing
            ' Quantidade and Data, for example, give "Quantidade de Vagas, Data".
            Dim TipoAlteracao As String = ""
            Dim Quantidade As String = ""
            Dim Data As String = ""
            Dim Fundamento As String = ""
            Dim Ato As String = ""
            Dim Ano As String = ""
            Dim Tipo As String = ""
            Dim Erro As String = ""

            CadSis.dtInconsistentes = New DataTable
            CadSis.dtInconsistentes.Columns.Add("Codigo")
            CadSis.dtInconsistentes.Columns.Add("Nome")
            CadSis.dtInconsistentes.Columns.Add("Alteracao")
            CadSis.dtInconsistentes.Columns.Add("Quantidade")
            CadSis.dtInconsistentes.Columns.Add("Data")
            CadSis.dtInconsistentes.Columns.Add("Fundamento")
            CadSis.dtInconsistentes.Columns.Add("Numero")
            CadSis.dtInconsistentes.Columns.Add("Ano")
            CadSis.dtInconsistentes.Columns.Add("Tipo")
            CadSis.dtErro = New DataTable
            CadSis.dtErro.Columns.Add("Codigo")
            CadSis.dtErro.Columns.Add("Descricao")
            CadSis.dtErro.Columns.Add("Erro")

            For Each historicoVaga As HistoricoVaga In historicoVagasList
                TipoAlteracao = historicoVaga.Alteracao
                ' Only an empty value counts as missing. In VB a Nothing string equals "", so null
                ' values from LerBase rows are caught, while CSV blanks already replaced by "N/A"
                ' pass this check.
                If TipoAlteracao = "" Then
                    If Erro <> "" Then
                        Erro += ", Tipo de Alteração"
                    Else
                        Erro += "Tipo de Alteração"
                    End If
                End If

                Quantidade = historicoVaga.Quantidade
                If Quantidade = "" Then
                    If Erro <> "" Then
                        Erro += ", Quantidade de Vagas"
                    Else
                        Erro += "Quantidade de Vagas"
                    End If
                End If

                Data = historicoVaga.Data
                If Data = "" Then
                    If Erro <> "" Then
                        Erro += ", Data"
                    Else
                        Erro += "Data"
                    End If
                End If

                Fundamento = historicoVaga.Fundamento
                If Fundamento = "" Then
                    If Erro <> "" Then
                        Erro += ", Fundamento Legal"
                    Else
                        Erro += "Fundamento Legal"
                    End If
                Else
                    ' Fundamento is compared as text, so "N/A" from an empty cell or any other
                    ' text is not 1. Ato and Ano are required only when Fundamento is 1, and
                    ' TipoNorma only when Modo is also 3.
                    If Fundamento = "1" Then

                        Ato = historicoVaga.Ato
                        If Ato = "" Then
                            If Erro <> "" Then
                                Erro += ", Ato Normativo"
                            Else
                                Erro += "Ato Normativo"
                            End If
                        End If

                        Ano = historicoVaga.Ano
                        If Ano = "" Then
                            If Erro <> "" Then
                                Erro += ", Ano do Ato"
                            Else
                                Erro += "Ano do Ato"
                            End If
                        End If

                        If CadSis.Modo = 3 Then
                            Tipo = historicoVaga.TipoNorma
                            If Tipo = "" Then
                                If Erro <> "" Then
                                    Erro += ", Tipo de Norma"
                                Else
                                    Erro += "Tipo de Norma"
                                End If
                            End If
                        End If

                    End If
                End If

                ' Erro is cleared only here, the only branch where it is non-empty, so each item
                ' starts with an empty list. The item's Status is overwritten with Invalido, so an
                ' invalid item never also reaches dtInconsistentes.
                If Erro <> "" Then
                    Dim rowerro As DataRow = CadSis.dtErro.NewRow()
                    rowerro("Codigo") = historicoVaga.CodigoCargo
                    rowerro("Descricao") = historicoVaga.NomeCargo

                    rowerro("Erro") = Erro

                    historicoVaga.Status = EnumHelper.Status.Invalido
                    historicoVaga.StatusDescricao = EnumHelper.Status.Invalido.ToString
                    Erro = ""
                    CadSis.dtErro.Rows.Add(rowerro)
                Else
                    ' Only rows that LerCSV could not match in the database are copied. Pendente
                    ' and Enviado rows produce no entry.
                    If historicoVaga.Status = EnumHelper.Status.Inconsistente Then
                        Dim rowInconsistente As DataRow = CadSis.dtInconsistentes.NewRow()
                        rowInconsistente("Codigo") = historicoVaga.CodigoCargo
                        rowInconsistente("Nome") = historicoVaga.NomeCargo
                        rowInconsistente("Alteracao") = historicoVaga.Alteracao
                        rowInconsistente("Quantidade") = historicoVaga.Quantidade
                        rowInconsistente("Data") = historicoVaga.Data
                        rowInconsistente("Fundamento") = historicoVaga.Fundamento
                        rowInconsistente("Numero") = historicoVaga.Ato
                        rowInconsistente("Ano") = historicoVaga.Ano
                        rowInconsistente("Tipo") = historicoVaga.TipoNorma

                        CadSis.dtInconsistentes.Rows.Add(rowInconsistente)
                    End If
                End If

            Next

            Return True

        Catch ex As Exception
            MsgBox("Erro ao Verificar registros do Histórico de Vagas Erros. Favor informar a MILELOR Sistemas!", vbCritical)
            Return False
        End Try


    End Function


    ''' <summary>
    ''' Maps the four exact alteration texts to the codes "1" to "4" stored in TipoAlteracao. Any
    ''' other text, including a code that is already numeric, is returned unchanged.
    ''' </summary>
    Public Function Alteracao(ByVal _Alteracao As String) As String
        Dim AlterText As String = _Alteracao
        If AlterText = "Criação de vaga" Then
            AlterText = "1"
        ElseIf AlterText = "Extinção de vaga" Then
            AlterText = "2"
        ElseIf AlterText = "Aumento de vaga" Then
            AlterText = "3"
        ElseIf AlterText = "Redução de vaga" Then
            AlterText = "4"
        End If
        Return AlterText
    End Function


    ''' <summary>
    ''' Writes one history row for the current company and firm and returns True, or returns False
    ''' on any exception without showing a message. CDate throws for a Data of "N/A" or empty, so
    ''' such items are never written.
    ''' </summary>
    Function Insert(ByVal historico As HistoricoVaga) As Boolean
        Try

            ' Each "/" and ":" in these patterns is replaced by the current culture's separators,
            ' as in the lookup format used by LerCSV. Both timestamps come from separate Now calls
            ' and can differ slightly.
            Dim Gravadata As String = Now.ToString("yyyy/MM/dd HH:mm:ss")
            Dim GravaDataHora As String = Now.ToString("yyyy/MM/dd HH:mm:ss")
            Dim DATAHISTORICO As String = CDate(historico.Data).ToString("yyyy/MM/dd HH:mm:ss")

            ' DynamicParameters built from the object exposes its public properties as
            ' @CodigoCargo, @Fundamento, @TipoNorma, @Ato, @Ano, @Quantidade and @Alteracao.
            ' Maquina and Usuario are added because HistoricoVaga does not carry them.
            Dim parametros As New Dapper.DynamicParameters(historico)
            parametros.Add("Maquina", Environment.MachineName)
            parametros.Add("Usuario", CadSis.USUARIO)

            ' Fundamento is written to ATO and Ato to NUMEROATO, the reverse of the aliases
            ' LerBase reads. The historic date fills both DATA and DATAHISTORICO, matching the
            ' isnull(DATAHISTORICO, DATA) lookups.
            Dapper.SqlMapper.Execute(banco, "INSERT INTO HistoricoVagas ( CODEMP, CODFIRMA, DTINCLUSAO, CODFUN, TIPOALTERACAO, ATO, TIPOATO, NUMEROATO, ANOATO, DATA, VAGAS, Maquina, Usuario, DataHora, DATAHISTORICO ) VALUES ( " & CadSis.CodEmp & ", " & CadSis.CodFirma & ", '" & Gravadata & "', @CodigoCargo, @ALTERACAO, @Fundamento, @TipoNorma, @ATO, @ANO, '" & DATAHISTORICO & "', @Quantidade, @Maquina, @Usuario, '" & GravaDataHora & "', '" & DATAHISTORICO & "' )", parametros)

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
