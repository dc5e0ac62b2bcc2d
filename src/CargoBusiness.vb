Imports System.IO
Imports Dapper

''' <summary>
''' Compares the court's CSV of Cargos with the positions of AFPAI06 (TIPOCADASTRO 2 is a cargo,
''' 1 a função) for CadSis.Ano and CadSis.Mes, and marks each record 0 Invalido, 1 Inconsistente,
''' 2 Pendente or 3 Enviado.
''' </summary>
Public Class CargoBusiness
    Inherits Connection

    ''' <summary>
    ''' Reads the file chosen in MdiPrincipal.OpenFileDialog1: Município; Entidade; Código; Nome.
    ''' Lines before the "Município" header (the title) and the header itself are skipped. A code is
    ''' found when it equals the cargo's CODFUN or its CodigoTCE. Returns Nothing on any error.
    ''' </summary>
    Public Function LerCSV() As List(Of Cargo)
        Try
            Dim cargoList As New List(Of Cargo)
            Dim cabecalho As Boolean = False

            Dim fileCSV As New FileInfo(MdiPrincipal.OpenFileDialog1.FileName)
            Dim MyReader As New FileIO.TextFieldParser(fileCSV.FullName, System.Text.Encoding.Default)
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.Delimiters = New String() {";"}
            MyReader.HasFieldsEnclosedInQuotes = True

            While Not MyReader.EndOfData
                Try
                    Dim currentRow As String() = MyReader.ReadFields()

                    If currentRow(0) = "Município" Then
                        cabecalho = True
                    ElseIf cabecalho And currentRow(0) <> "" Then
                        Dim cargo As New Cargo
                        cargo.Municipio = currentRow(0)
                        cargo.NomeEntidade = currentRow(1)
                        ' Codes may arrive as "code-name"; only the code is kept.
                        cargo.CodigoCargo = Split(currentRow(2), "-")(0).Trim
                        cargo.NomeCargo = currentRow(3)

                        Dim total As Integer = banco.Query(Of Integer)("SELECT COUNT (*) FROM AFPAI06 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND ANO = @Ano AND MES = @Mes AND TIPOCADASTRO = 2 AND ( CODFUN = @Codigo OR CodigoTCE = @Codigo )",
                            New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Codigo = cargo.CodigoCargo}).FirstOrDefault

                        If total = 0 Then
                            cargo.Status = EnumHelper.Status.Inconsistente
                            cargo.StatusDescricao = EnumHelper.Status.Inconsistente.ToString
                            cargo.Image = My.Resources.cancel_blue
                            CadSis.Total += 1
                        Else
                            cargo.Status = EnumHelper.Status.Enviado
                            cargo.StatusDescricao = EnumHelper.Status.Enviado.ToString
                            cargo.Image = My.Resources.ok
                        End If

                        cargoList.Add(cargo)
                    End If
                Catch ex As FileIO.MalformedLineException
                End Try

                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            End While
            MyReader.Close()

            Application.DoEvents()
            MdiPrincipal.pbLoading.Visible = False
            Return cargoList
        Catch ex As Exception
            MsgBox("Erro ao Ler CSV de Cargos. Favor informar a MILELOR Sistemas!", vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends to the list it receives, as Pendente, every cargo of the current company, firm and
    ''' period with GeraAudesp = 1 whose CODFUN and CodigoTCE are both absent from it. Returns
    ''' Nothing on any error.
    ''' </summary>
    Public Function LerBase(ByVal cargoList As List(Of Cargo)) As List(Of Cargo)
        Try
            Dim cargos As List(Of Cargo) = banco.Query(Of Cargo)("SELECT CODFUN AS CodigoCargo, CodigoTCE, DESCRICAO AS NomeCargo FROM AFPAI06 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND ANO = @Ano AND MES = @Mes AND TIPOCADASTRO = 2 AND GERAAUDESP = 1 ORDER BY CODFUN",
                New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).ToList

            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = cargos.Count

            For Each cargo As Cargo In cargos
                Dim cont As Integer = cargoList.Where(Function(x) x.CodigoCargo = cargo.CodigoCargo Or (cargo.CodigoTCE <> "" And x.CodigoCargo = cargo.CodigoTCE)).Count
                If cont = 0 Then
                    cargo.Image = My.Resources.warning
                    cargo.Municipio = CadSis.CodMunicipio
                    cargo.NomeEntidade = CadSis.NomeEntidade
                    cargo.Status = EnumHelper.Status.Pendente
                    cargo.StatusDescricao = EnumHelper.Status.Pendente.ToString
                    cargoList.Add(cargo)
                End If

                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next
            MdiPrincipal.pbLoading.Visible = False

            Return cargoList
        Catch ex As Exception
            MsgBox("Erro ao Ler Base dos registros de Cargos. Favor informar a MILELOR Sistemas!", vbCritical)
            Return Nothing
        End Try
    End Function

    Public Shared Sub ArrumaGrid(ByVal cargoList As List(Of Cargo))
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()

        MdiPrincipal.CSVGridControl.DataSource = cargoList.OrderBy(Function(x) x.Status).ThenBy(Function(x) x.NomeCargo).ToList

        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True

        MdiPrincipal.CSVGridView.Columns("Municipio").Visible = False
        MdiPrincipal.CSVGridView.Columns("NomeEntidade").Visible = False

        MdiPrincipal.CSVGridView.Columns("CodigoCargo").Caption = "Código"
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Caption = "Código TCE"
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("NomeCargo").Caption = "Cargo"
        MdiPrincipal.CSVGridView.Columns("NomeCargo").Width = 400
        MdiPrincipal.CSVGridView.Columns("NomeCargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NomeCargo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Visible = False
    End Sub

    ''' <summary>
    ''' Rebuilds CadSis.dtErro and CadSis.dtInconsistentes. A record missing its code or name
    ''' becomes Invalido; the remaining Inconsistente records go to dtInconsistentes.
    ''' </summary>
    Public Function VerificaErro(ByVal cargoList As List(Of Cargo)) As Boolean
        Try
            Dim Erro As String = ""

            CadSis.dtInconsistentes = New DataTable
            CadSis.dtInconsistentes.Columns.Add("Codigo")
            CadSis.dtInconsistentes.Columns.Add("Nome")
            CadSis.dtErro = New DataTable
            CadSis.dtErro.Columns.Add("Codigo")
            CadSis.dtErro.Columns.Add("Descricao")
            CadSis.dtErro.Columns.Add("Erro")

            For Each cargo As Cargo In cargoList
                Erro = ""
                If cargo.CodigoCargo = "" Then Erro &= ", Código do Cargo"
                If cargo.NomeCargo = "" Then Erro &= ", Nome do Cargo"

                If Erro <> "" Then
                    Dim rowerro As DataRow = CadSis.dtErro.NewRow()
                    rowerro("Codigo") = cargo.CodigoCargo
                    rowerro("Descricao") = cargo.NomeCargo
                    rowerro("Erro") = Erro.Substring(2)
                    CadSis.dtErro.Rows.Add(rowerro)

                    cargo.Status = EnumHelper.Status.Invalido
                    cargo.StatusDescricao = EnumHelper.Status.Invalido.ToString
                ElseIf cargo.Status = EnumHelper.Status.Inconsistente Then
                    Dim rowInconsistente As DataRow = CadSis.dtInconsistentes.NewRow()
                    rowInconsistente("Codigo") = cargo.CodigoCargo
                    rowInconsistente("Nome") = cargo.NomeCargo
                    CadSis.dtInconsistentes.Rows.Add(rowInconsistente)
                End If
            Next

            Return True
        Catch ex As Exception
            MsgBox("Erro ao Verificar registros de Cargos. Favor informar a MILELOR Sistemas!", vbCritical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Number of funções (TIPOCADASTRO 1) of the period whose CODFUN or CodigoTCE is the code: a
    ''' cargo the court already has that the payroll registered as a função. 0 means the code is
    ''' new.
    ''' </summary>
    Public Function Verifica(ByVal codigo As String) As Integer
        Return banco.Query(Of Integer)("SELECT COUNT (*) FROM AFPAI06 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND ANO = @Ano AND MES = @Mes AND TIPOCADASTRO = 1 AND ( CODFUN = @Codigo OR CodigoTCE = @Codigo )",
            New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Codigo = codigo}).FirstOrDefault
    End Function

    ''' <summary>
    ''' CODFUN of the period's cargo or função named exactly so, or 0 when there is none.
    ''' </summary>
    Public Function VerificaCargo(ByVal nome As String) As Integer
        Return banco.Query(Of Integer)("SELECT CODFUN FROM AFPAI06 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND ANO = @Ano AND MES = @Mes AND DESCRICAO = @Descricao",
            New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Descricao = nome}).FirstOrDefault
    End Function

    ''' <summary>
    ''' Registers the cargo in AFPAI06 for the current period under its court code, flagged for
    ''' the AUDESP. Returns False on any error without a message.
    ''' </summary>
    Public Function Insert(ByVal cargo As Cargo) As Boolean
        Try
            banco.Execute("INSERT INTO AFPAI06 (CODEMP,CODFIRMA,ANO,MES,CODFUN,DESCRICAO,TIPOCADASTRO,GERAAUDESP) VALUES (@CodEmp,@CodFirma,@Ano,@Mes,@Codigo,@Descricao,2,1)",
                New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Codigo = cargo.CodigoCargo, .Descricao = cargo.NomeCargo})
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Turns the função registered under the cargo's code into a cargo (TIPOCADASTRO 2). Returns
    ''' False on any error without a message.
    ''' </summary>
    Public Function Update(ByVal cargo As Cargo) As Boolean
        Try
            banco.Execute("UPDATE AFPAI06 SET TIPOCADASTRO = 2 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND ANO = @Ano AND MES = @Mes AND TIPOCADASTRO = 1 AND ( CODFUN = @Codigo OR CodigoTCE = @Codigo )",
                New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes, .Codigo = cargo.CodigoCargo})
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
