Imports System.IO
Imports Dapper

''' <summary>
''' Compares the court's CSV of Agentes Públicos with the staff register AFPAI09 by CPF and marks
''' each record 0 Invalido, 1 Inconsistente, 2 Pendente or 3 Enviado.
''' </summary>
Public Class AgentePublicoBusiness
    Inherits Connection

    ''' <summary>
    ''' Reads the file chosen in MdiPrincipal.OpenFileDialog1: Município; Entidade; Nome; CPF; PIS;
    ''' Data de Nascimento; Sexo; Nacionalidade; Escolaridade; Especialidade. Lines before the
    ''' "Município" header (the title) and the header itself are skipped. Returns Nothing on any
    ''' error.
    ''' </summary>
    Public Function LerCSV() As List(Of AgentePublico)
        ' Any exception outside the inner handler ends the read and discards everything parsed so
        ' far, such as a missing file or a data row with fewer than ten fields, whose index error
        ' the MalformedLineException handler does not catch.
        Try
            Dim agentePublicoList As New List(Of AgentePublico)
            ' Stays False until the header row appears, so the title lines above it are never read
            ' as data; a file without a "Município" row returns an empty list.
            Dim cabecalho As Boolean = False

            Dim fileCSV As New FileInfo(MdiPrincipal.OpenFileDialog1.FileName)
            ' Encoding.Default is the platform's default encoding, so the accented header match
            ' below only succeeds when the file was saved in it.
            Dim MyReader As New FileIO.TextFieldParser(fileCSV.FullName, System.Text.Encoding.Default)
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.Delimiters = New String() {";"}
            ' Lets a quoted field contain a semicolon without being split.
            MyReader.HasFieldsEnclosedInQuotes = True

            While Not MyReader.EndOfData
                ' A malformed line is skipped alone; the loop and the progress bar still move on
                ' to the next line.
                Try
                    Dim currentRow As String() = MyReader.ReadFields()

                    If currentRow(0) = "Município" Then
                        cabecalho = True
                    ElseIf cabecalho And currentRow(0) <> "" Then
                        Dim agentePublico As New AgentePublico
                        agentePublico.Municipio = currentRow(0)
                        agentePublico.NomeEntidade = currentRow(1)
                        agentePublico.Nome = currentRow(2)
                        ' The register keeps the CPF as digits only, e.g. "111.222.333-44" becomes
                        ' "11122233344".
                        agentePublico.CPF = currentRow(3).Replace(".", "").Replace("-", "")
                        agentePublico.PIS = currentRow(4)
                        ' Kept as the cell text, not converted; VerificaErros only checks that it
                        ' is not empty.
                        agentePublico.DataNascimento = currentRow(5)
                        ' AFPAI09.SEXO holds one letter: "Masculino" becomes "M".
                        agentePublico.Sexo = Left(currentRow(6), 1)
                        ' Coded fields may arrive as "code-name"; only the code is kept.
                        agentePublico.Nacionalidade = Split(currentRow(7), "-")(0).Trim
                        ' Without a "-", Split returns the whole cell, so a bare code passes
                        ' through, while "3-Médio" would become "3".
                        agentePublico.Escolaridade = Split(currentRow(8), "-")(0).Trim
                        agentePublico.Especialidade = currentRow(9)

                        'Verifica no Banco se o agente já está cadastrado, através do CPF
                        Dim total As Integer = banco.Query(Of Integer)("SELECT COUNT (*) FROM AFPAI09 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND CPF = @CPF",
                            New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .CPF = agentePublico.CPF}).FirstOrDefault

                        ' The lookup matches CPF only within CadSis.CodEmp and CadSis.CodFirma, so
                        ' a zero count means the court lists someone the register lacks for this
                        ' company and firm.
                        If total = 0 Then
                            agentePublico.Status = EnumHelper.Status.Inconsistente
                            agentePublico.StatusDescricao = EnumHelper.Status.Inconsistente.ToString
                            agentePublico.Image = My.Resources.cancel_blue
                            ' CadSis.Total is only incremented here, never reset, so it counts
                            ' Inconsistente rows on top of what it held before the call.
                            CadSis.Total += 1
                        Else
                            agentePublico.Status = EnumHelper.Status.Enviado
                            agentePublico.StatusDescricao = EnumHelper.Status.Enviado.ToString
                            agentePublico.Image = My.Resources.ok
                        End If

                        agentePublicoList.Add(agentePublico)
                    End If
                Catch ex As FileIO.MalformedLineException
                End Try

                ' DoEvents keeps the form painting during a long file; the bar advances once per
                ' line read, title and header lines included, and its Maximum is not set in this
                ' method.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            End While
            MyReader.Close()

            Application.DoEvents()
            MdiPrincipal.pbLoading.Visible = False
            Return agentePublicoList
        Catch ex As Exception
            ' Callers get Nothing, not an empty list, so the result must be tested before it is
            ' passed to LerBase, VerificaErros or ArrumaGrid.
            MsgBox("Erro ao Ler CSV de Agente Público. Favor informar a MILELOR Sistemas!", vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends to the list it receives, as Pendente, every agent of the current company and firm
    ''' on the payroll of CadSis.Ano and CadSis.Mes (judicial pension holders excluded) whose CPF
    ''' is not in it. Returns Nothing on any error.
    ''' </summary>
    Public Function LerBase(ByVal agentePublicoList As List(Of AgentePublico)) As List(Of AgentePublico)
        Try
            ' DISTINCT merges the AFPAI07 rows of one person in the month into a single agent as
            ' long as every selected column is equal; a NULL PensaoJudicial counts as not a
            ' pension holder.
            Dim agentes As List(Of AgentePublico) = banco.Query(Of AgentePublico)("SELECT DISTINCT A9.NOME AS Nome, A9.CPF, A9.PIS, A9.DTNASC AS DataNascimento, A9.SEXO AS Sexo, A9.NACRAIS AS Nacionalidade, A9.INSTRAIS AS Escolaridade, A9.SuperiorCompleto AS Especialidade" &
                " FROM AFPAI09 A9 INNER JOIN AFPAI07 A7 ON A9.CODEMP = A7.CODEMP AND A9.CODFIRMA = A7.CODFIRMA AND A9.CHAPA = A7.CHAPA" &
                " WHERE A9.CODEMP = @CodEmp AND A9.CODFIRMA = @CodFirma AND A7.ANO = @Ano AND A7.MES = @Mes" &
                " AND ( A9.PensaoJudicial <> 'S' OR A9.PensaoJudicial IS NULL ) ORDER BY A9.NOME",
                New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).ToList

            ' The bar is reused: it restarts at zero and now measures database agents instead of
            ' CSV lines.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = agentes.Count

            For Each agente As AgentePublico In agentes
                ' Convert.ToString turns Nothing or DBNull into "", so a null DTNASC stays empty
                ' and VerificaErros later marks that agent Invalido.
                If Convert.ToString(agente.DataNascimento) <> "" Then
                    ' ToShortDateString follows the current culture, for example dd/MM/yyyy under
                    ' pt-BR, and runs even for agents that are not added below.
                    agente.DataNascimento = CDate(agente.DataNascimento).ToShortDateString
                End If

                ' The list grows inside this loop, so if two query rows share a CPF while
                ' differing in another column, the second finds the first and is not added again.
                Dim cont As Integer = agentePublicoList.Where(Function(x) x.CPF = agente.CPF).Count
                If cont = 0 Then
                    agente.Image = My.Resources.warning
                    agente.Municipio = CadSis.CodMunicipio
                    agente.NomeEntidade = CadSis.NomeEntidade
                    agente.Status = EnumHelper.Status.Pendente
                    agente.StatusDescricao = EnumHelper.Status.Pendente.ToString
                    ' The received list is changed in place, and the function returns that same
                    ' list object.
                    agentePublicoList.Add(agente)
                End If

                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next
            MdiPrincipal.pbLoading.Visible = False

            Return agentePublicoList
        Catch ex As Exception
            MsgBox("Erro ao Ler Base dos registros de Agente Público. Favor informar a MILELOR Sistemas!", vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Clearing the columns and unbinding first makes the grid build fresh columns from
    ''' AgentePublico's property names when rebound; every Columns(name) call below depends on those
    ''' names.
    ''' </summary>
    Public Shared Sub ArrumaGrid(ByVal agentePublicoList As List(Of AgentePublico))
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()

        ' Status ascending puts Invalido (0) first, then Inconsistente, Pendente and Enviado, each
        ' group sorted by Nome.
        MdiPrincipal.CSVGridControl.DataSource = agentePublicoList.OrderBy(Function(x) x.Status).ThenBy(Function(x) x.Nome).ToList

        ' The Image column is a fixed 25-pixel icon column with a blank caption that the user
        ' cannot edit, move or resize.
        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True

        MdiPrincipal.CSVGridView.Columns("Municipio").Visible = False
        MdiPrincipal.CSVGridView.Columns("NomeEntidade").Visible = False

        MdiPrincipal.CSVGridView.Columns("Nome").Caption = "Nome"
        MdiPrincipal.CSVGridView.Columns("Nome").Width = 300
        MdiPrincipal.CSVGridView.Columns("Nome").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Nome").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CPF").Caption = "CPF"
        MdiPrincipal.CSVGridView.Columns("CPF").Width = 100
        MdiPrincipal.CSVGridView.Columns("CPF").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CPF").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("PIS").Caption = "PIS"
        MdiPrincipal.CSVGridView.Columns("PIS").Width = 100
        MdiPrincipal.CSVGridView.Columns("PIS").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("PIS").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataNascimento").Caption = "Data de Nascimento"
        MdiPrincipal.CSVGridView.Columns("DataNascimento").Width = 120
        MdiPrincipal.CSVGridView.Columns("DataNascimento").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataNascimento").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Sexo").Caption = "Sexo"
        MdiPrincipal.CSVGridView.Columns("Sexo").Width = 50
        MdiPrincipal.CSVGridView.Columns("Sexo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Sexo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Nacionalidade").Visible = False
        MdiPrincipal.CSVGridView.Columns("Escolaridade").Visible = False
        MdiPrincipal.CSVGridView.Columns("Especialidade").Visible = False
        ' The status number and its text stay bound but hidden; the icon alone shows each row's
        ' state in the grid.
        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Visible = False
    End Sub

    ''' <summary>
    ''' Rebuilds CadSis.dtErro and CadSis.dtInconsistentes. A record missing a field that
    ''' dbPrincipal.GravarAgentePublico writes as a date or a number (or Nome, CPF, Sexo) becomes
    ''' Invalido; the remaining Inconsistente records go to dtInconsistentes.
    ''' </summary>
    Public Function VerificaErros(ByVal agentePublicoList As List(Of AgentePublico)) As Boolean
        Try
            Dim Erro As String = ""

            ' Both tables are replaced on each call, so results of an earlier check, including one
            ' made by AtoNormativoBusiness, are discarded.
            CadSis.dtInconsistentes = New DataTable
            CadSis.dtInconsistentes.Columns.Add("Nome")
            CadSis.dtInconsistentes.Columns.Add("CPF")
            CadSis.dtInconsistentes.Columns.Add("PIS")
            CadSis.dtInconsistentes.Columns.Add("DataNascimento")
            CadSis.dtInconsistentes.Columns.Add("Sexo")
            CadSis.dtErro = New DataTable
            CadSis.dtErro.Columns.Add("Codigo")
            CadSis.dtErro.Columns.Add("Descricao")
            CadSis.dtErro.Columns.Add("Erro")

            For Each agente As AgentePublico In agentePublicoList
                Erro = ""
                ' For String properties, VB's = treats Nothing as "", so a missing field and an
                ' empty field are both caught.
                If agente.Nome = "" Then Erro &= ", Nome"
                If agente.CPF = "" Then Erro &= ", CPF"
                If Convert.ToString(agente.DataNascimento) = "" Then Erro &= ", Data de Nascimento"
                If agente.Sexo = "" Then Erro &= ", Sexo"
                If agente.Nacionalidade = "" Then Erro &= ", Nacionalidade"
                If agente.Escolaridade = "" Then Erro &= ", Escolaridade"

                ' Example: an agent missing Sexo and Escolaridade builds ", Sexo, Escolaridade",
                ' and Substring(2) drops the leading comma and space to give "Sexo, Escolaridade".
                If Erro <> "" Then
                    Dim rowerro As DataRow = CadSis.dtErro.NewRow()
                    rowerro("Codigo") = agente.CPF
                    rowerro("Descricao") = agente.Nome
                    rowerro("Erro") = Erro.Substring(2)
                    CadSis.dtErro.Rows.Add(rowerro)

                    ' Invalido replaces any status set while reading, but Image is left as it was,
                    ' so the icon still reflects the earlier status.
                    agente.Status = EnumHelper.Status.Invalido
                    agente.StatusDescricao = EnumHelper.Status.Invalido.ToString
                ElseIf agente.Status = EnumHelper.Status.Inconsistente Then
                    Dim rowInconsistente As DataRow = CadSis.dtInconsistentes.NewRow()
                    rowInconsistente("Nome") = agente.Nome
                    rowInconsistente("CPF") = agente.CPF
                    rowInconsistente("PIS") = agente.PIS
                    rowInconsistente("DataNascimento") = agente.DataNascimento
                    rowInconsistente("Sexo") = agente.Sexo
                    CadSis.dtInconsistentes.Rows.Add(rowInconsistente)
                End If
            Next

            ' True means the check ran, not that every record passed; failures are the rows of
            ' CadSis.dtErro.
            Return True
        Catch ex As Exception
            MsgBox("Erro ao Verificar registros de Agente Público. Favor informar a MILELOR Sistemas!", vbCritical)
            Return False
        End Try
    End Function

End Class
