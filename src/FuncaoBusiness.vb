Imports System.IO
Imports Dapper

''' <summary>
''' Compares the court's CSV of Funções with the funções of AFPAI06 (TIPOCADASTRO 1) for
''' CadSis.Ano and CadSis.Mes, and marks each record 0 Invalido, 1 Inconsistente, 2 Pendente or
''' 3 Enviado.
''' </summary>
Public Class FuncaoBusiness
    Inherits Connection

    ''' <summary>
    ''' Reads the file chosen in MdiPrincipal.OpenFileDialog1: Município; Entidade; Código; Nome.
    ''' Lines before the "Município" header (the title) and the header itself are skipped. A code is
    ''' found when it equals the função's CODFUN or its CodigoTCE. Returns Nothing on any error.
    ''' </summary>
    Public Function LerCSV() As List(Of Funcao)
        ' Any exception other than a malformed line, such as a missing file or a failed query,
        ' jumps to the outer Catch, which discards the rows already read.
        Try
            Dim funcaoList As New List(Of Funcao)
            ' Stays False until the "Município" header row is met, so title lines above it never
            ' become records; a file without that header yields an empty list.
            Dim cabecalho As Boolean = False

            Dim fileCSV As New FileInfo(MdiPrincipal.OpenFileDialog1.FileName)
            Dim MyReader As New FileIO.TextFieldParser(fileCSV.FullName, System.Text.Encoding.Default)
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.Delimiters = New String() {";"}
            ' Fields are split on semicolons and may be quoted, so a name that contains ";"
            ' survives when it is enclosed in quotes.
            MyReader.HasFieldsEnclosedInQuotes = True

            While Not MyReader.EndOfData
                Try
                    ' A line the parser cannot split raises MalformedLineException, which the
                    ' inner Catch swallows, so that line is skipped and reading goes on with the
                    ' next one.
                    Dim currentRow As String() = MyReader.ReadFields()

                    ' A later row whose first field is "Município" again only sets the flag again
                    ' and is not read as a record.
                    If currentRow(0) = "Município" Then
                        cabecalho = True
                    ElseIf cabecalho And currentRow(0) <> "" Then
                        ' Reached only after the header and when the first field is not empty; a
                        ' row with an empty Município is dropped and counts only on the progress
                        ' bar.
                        Dim funcao As New Funcao
                        funcao.Municipio = currentRow(0)
                        funcao.NomeEntidade = currentRow(1)
                        ' Codes may arrive as "code-name"; only the code is kept.
                        funcao.CodigoFuncao = Split(currentRow(2), "-")(0).Trim
                        funcao.NomeFuncao = currentRow(3)

                        ' For a field "012-PROFESSOR" the code is "012", and COUNT looks for a
                        ' função of the session's company, firm, year and month whose CODFUN or
                        ' CodigoTCE equals "012"; Dapper sends each anonymous-object member as a
                        ' parameter of the same name.
                        Dim total As Integer = banco.Query(Of Integer)("SELECT COUNT (*) FROM AFPAI06 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND ANO = @Ano AND MES = @Mes AND TIPOCADASTRO = 1 AND ( CODFUN = @Codigo OR CodigoTCE = @Codigo )",
                            New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Codigo = funcao.CodigoFuncao}).FirstOrDefault

                        ' Not found: the court lists a função the payroll lacks, so it becomes
                        ' Inconsistente and adds one to CadSis.Total, which is not reset here and
                        ' so keeps growing across reads unless a caller clears it.
                        If total = 0 Then
                            funcao.Status = EnumHelper.Status.Inconsistente
                            funcao.StatusDescricao = EnumHelper.Status.Inconsistente.ToString
                            funcao.Image = My.Resources.cancel_blue
                            CadSis.Total += 1
                        Else
                            ' Found under either code, so the função already exists in the payroll
                            ' and the record counts as Enviado.
                            funcao.Status = EnumHelper.Status.Enviado
                            funcao.StatusDescricao = EnumHelper.Status.Enviado.ToString
                            funcao.Image = My.Resources.ok
                        End If

                        ' Both outcomes are kept so LerBase can later tell which payroll funções
                        ' the CSV already covers.
                        funcaoList.Add(funcao)
                    End If
                Catch ex As FileIO.MalformedLineException
                End Try

                ' DoEvents lets the form repaint during the per-row queries; the bar advances once
                ' per parsed line, title and header included, and its Maximum is not set here, so
                ' the caller sizes it before reading.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            End While
            ' Closing releases the file before the list goes back to the caller.
            MyReader.Close()

            Application.DoEvents()
            MdiPrincipal.pbLoading.Visible = False
            Return funcaoList
        Catch ex As Exception
            MsgBox("Erro ao Ler CSV de Funções. Favor informar a MILELOR Sistemas!", vbCritical)
            ' Callers get Nothing, not an empty list, so they test for Nothing before passing the
            ' result to LerBase or ArrumaGrid.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends to the list it receives, as Pendente, every função of the current company, firm and
    ''' period with GeraAudesp = 1 whose CODFUN and CodigoTCE are both absent from it. Returns
    ''' Nothing on any error.
    ''' </summary>
    Public Function LerBase(ByVal funcaoList As List(Of Funcao)) As List(Of Funcao)
        Try
            ' The AS aliases let Dapper map the columns onto Funcao by name; Image keeps its
            ' warning default and Status stays 0 until a row is chosen as Pendente.
            Dim funcoes As List(Of Funcao) = banco.Query(Of Funcao)("SELECT CODFUN AS CodigoFuncao, CodigoTCE, DESCRICAO AS NomeFuncao FROM AFPAI06 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND ANO = @Ano AND MES = @Mes AND TIPOCADASTRO = 1 AND GERAAUDESP = 1 ORDER BY CODFUN",
                New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).ToList

            ' The bar is reset and sized to the number of payroll funções, since the loop advances
            ' it once per função.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = funcoes.Count

            For Each funcao As Funcao In funcoes
                ' With the CSV holding "012", a função with CODFUN "7" and CodigoTCE "012" counts
                ' 1 and is skipped, while one with CODFUN "8" and an empty CodigoTCE counts 0 and
                ' is appended; a Nothing CodigoTCE compares equal to "" in VB, so its TCE test is
                ' also off.
                Dim cont As Integer = funcaoList.Where(Function(x) x.CodigoFuncao = funcao.CodigoFuncao Or (funcao.CodigoTCE <> "" And x.CodigoFuncao = funcao.CodigoTCE)).Count
                ' The list grows during this loop, so a later row whose CODFUN equals one just
                ' appended is treated as covered and not added twice.
                If cont = 0 Then
                    funcao.Image = My.Resources.warning
                    ' Payroll rows carry no municipality or entity, so the session values fill
                    ' those columns.
                    funcao.Municipio = CadSis.CodMunicipio
                    funcao.NomeEntidade = CadSis.NomeEntidade
                    funcao.Status = EnumHelper.Status.Pendente
                    funcao.StatusDescricao = EnumHelper.Status.Pendente.ToString
                    ' The list passed in is changed in place, and the same reference is returned.
                    funcaoList.Add(funcao)
                End If

                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next
            MdiPrincipal.pbLoading.Visible = False

            Return funcaoList
        Catch ex As Exception
            MsgBox("Erro ao Ler Base dos registros de Funções. Favor informar a MILELOR Sistemas!", vbCritical)
            ' By then the caller's list may already hold some of the Pendente additions, yet
            ' Nothing is returned.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Clearing the columns and the data source first makes the grid rebuild its columns from
    ''' Funcao's properties when the new list is bound; every column name used below must match one
    ''' of those properties.
    ''' </summary>
    Public Shared Sub ArrumaGrid(ByVal funcaoList As List(Of Funcao))
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()

        ' Ascending Status puts Invalido first, then Inconsistente, Pendente and Enviado; ToList
        ' binds a new list of the same objects, so later status changes show after a refresh but
        ' added records do not until rebinding.
        MdiPrincipal.CSVGridControl.DataSource = funcaoList.OrderBy(Function(x) x.Status).ThenBy(Function(x) x.NomeFuncao).ToList

        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True

        ' Hidden but still bound, so code that reads the grid's rows can use them.
        MdiPrincipal.CSVGridView.Columns("Municipio").Visible = False
        MdiPrincipal.CSVGridView.Columns("NomeEntidade").Visible = False

        MdiPrincipal.CSVGridView.Columns("CodigoFuncao").Caption = "Código"
        MdiPrincipal.CSVGridView.Columns("CodigoFuncao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Caption = "Código TCE"
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("NomeFuncao").Caption = "Função"
        MdiPrincipal.CSVGridView.Columns("NomeFuncao").Width = 400
        MdiPrincipal.CSVGridView.Columns("NomeFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NomeFuncao").OptionsColumn.AllowMove = False

        ' Status stays hidden because the icon and the sort order already show it, and
        ' AtualizaGrid counts it from the bound items.
        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Visible = False
    End Sub

    ''' <summary>
    ''' Rebuilds CadSis.dtErro and CadSis.dtInconsistentes. A record missing its code or name
    ''' becomes Invalido; the remaining Inconsistente records go to dtInconsistentes.
    ''' </summary>
    Public Function VerificaErro(ByVal funcaoList As List(Of Funcao)) As Boolean
        Try
            Dim Erro As String = ""

            ' New tables replace the shared ones on every call, so results of any earlier check
            ' are discarded.
            CadSis.dtInconsistentes = New DataTable
            CadSis.dtInconsistentes.Columns.Add("Codigo")
            CadSis.dtInconsistentes.Columns.Add("Nome")
            CadSis.dtErro = New DataTable
            CadSis.dtErro.Columns.Add("Codigo")
            CadSis.dtErro.Columns.Add("Descricao")
            CadSis.dtErro.Columns.Add("Erro")

            For Each funcao As Funcao In funcaoList
                Erro = ""
                ' Each failed test adds ", name", and Substring(2) later drops the leading ", ":
                ' with both fields empty the stored text is "Código da Função, Nome da Função". A
                ' Nothing field also equals "" here.
                If funcao.CodigoFuncao = "" Then Erro &= ", Código da Função"
                If funcao.NomeFuncao = "" Then Erro &= ", Nome da Função"

                If Erro <> "" Then
                    Dim rowerro As DataRow = CadSis.dtErro.NewRow()
                    rowerro("Codigo") = funcao.CodigoFuncao
                    rowerro("Descricao") = funcao.NomeFuncao
                    rowerro("Erro") = Erro.Substring(2)
                    CadSis.dtErro.Rows.Add(rowerro)

                    ' The object in the list is changed, so the grid shows Invalido after a
                    ' refresh; an Inconsistente record that fails these tests goes only to dtErro,
                    ' and CadSis.Total keeps its earlier count.
                    funcao.Status = EnumHelper.Status.Invalido
                    funcao.StatusDescricao = EnumHelper.Status.Invalido.ToString
                ElseIf funcao.Status = EnumHelper.Status.Inconsistente Then
                    Dim rowInconsistente As DataRow = CadSis.dtInconsistentes.NewRow()
                    rowInconsistente("Codigo") = funcao.CodigoFuncao
                    rowInconsistente("Nome") = funcao.NomeFuncao
                    CadSis.dtInconsistentes.Rows.Add(rowInconsistente)
                End If
            Next

            ' True means the check ran, and it is returned even when dtErro has rows.
            Return True
        Catch ex As Exception
            MsgBox("Erro ao Verificar registros de Funções. Favor informar a MILELOR Sistemas!", vbCritical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 1 when the code is already registered in AFPAI06 for the period (as função or as cargo),
    ''' 0 otherwise.
    ''' </summary>
    Public Function VerificaImportacao(ByVal codigo As String) As Integer
        ' No TIPOCADASTRO filter applies here, unlike LerCSV: code "45" present once as função and
        ' once as cargo gives COUNT 2, which becomes 1.
        Dim total As Integer = banco.Query(Of Integer)("SELECT COUNT (*) FROM AFPAI06 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND ANO = @Ano AND MES = @Mes AND ( CODFUN = @Codigo OR CodigoTCE = @Codigo )",
            New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Codigo = codigo}).FirstOrDefault
        If total > 0 Then
            Return 1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Registers the função in AFPAI06 for the current period under its court code, flagged for
    ''' the AUDESP; the payroll user completes the other fields. Returns False on any error without
    ''' a message.
    ''' </summary>
    Public Function Insert(ByVal funcao As Funcao) As Boolean
        Try
            ' CODFUN receives the court code read from the CSV, and CodigoTCE is not in the column
            ' list; after inserting "012", a new LerCSV finds "012" by CODFUN and marks it
            ' Enviado.
            banco.Execute("INSERT INTO AFPAI06 (CODEMP,CODFIRMA,ANO,MES,CODFUN,DESCRICAO,TIPOCADASTRO,GERAAUDESP) VALUES (@CodEmp,@CodFirma,@Ano,@Mes,@Codigo,@Descricao,1,1)",
                New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Codigo = funcao.CodigoFuncao, .Descricao = funcao.NomeFuncao})
            Return True
        Catch ex As Exception
            ' A failed insert, whatever its cause, shows only as False, so the caller decides what
            ' to report.
            Return False
        End Try
    End Function

End Class
