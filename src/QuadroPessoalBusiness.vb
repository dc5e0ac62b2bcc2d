Imports Dapper

''' <summary>
''' Reads the Quadro de Pessoal from the database: the vagas of each cargo of AFPAI06 with
''' GeraAudesp = 1 for CadSis.Ano and CadSis.Mes, and how many of them the payroll fills. Every
''' record is Pendente unless VerificaErro finds it Invalido.
''' </summary>
Public Class QuadroPessoalBusiness
    Inherits Connection

    ''' <summary>
    ''' The sql text is pasted after the company filter, so it must be empty or begin with " AND "
    ''' (e.g. " AND codFirma = 1 "). Vagas providas are the staff of the month in the cargo who are
    ''' not dismissed (ATIVID other than 1). With agruparFirmas the firms' rows of one cargo,
    ''' recognised by the code the court knows (CodigoTCE, or CODFUN when that is empty), become
    ''' one row with the vagas summed. Returns Nothing on any error.
    ''' </summary>
    Public Function LerBase(ByVal sql As String, ByVal agruparFirmas As Boolean) As List(Of QuadroPessoal)
        ' Any exception, including one from the progress bar controls, lands in the Catch and
        ' yields Nothing, so callers must test the result for Nothing before using it.
        Try
            ' Each AFPAI06 row carries a correlated subquery that counts the AFPAI07 rows of the
            ' same company, firm, year, month and function. The session values are parameters, but
            ' the sql text is pasted in as it is. Replace is case-sensitive by default, so only
            ' the exact spelling codFirma is qualified as A6.codFirma.
            Dim quadroPessoalList As List(Of QuadroPessoal) = banco.Query(Of QuadroPessoal)("SELECT A6.CODFIRMA AS Firma, A6.CODFUN AS CodigoCargo, A6.CodigoTCE, A6.DESCRICAO AS NomeCargo, A6.VAGAS AS VagasTotal," &
                " ( SELECT COUNT (*) FROM AFPAI07 A7 WHERE A7.CODEMP = A6.CODEMP AND A7.CODFIRMA = A6.CODFIRMA AND A7.ANO = A6.ANO AND A7.MES = A6.MES AND A7.CGFUNCAO = A6.CODFUN AND A7.ATIVID <> 1 ) AS VagasProvidas" &
                " FROM AFPAI06 A6 WHERE A6.CODEMP = @CodEmp" & Replace(sql, "codFirma", "A6.codFirma") & " AND A6.ANO = @Ano AND A6.MES = @Mes AND A6.GERAAUDESP = 1 ORDER BY A6.CODFIRMA, A6.CODFUN",
                New With {.CodEmp = CadSis.CodEmp, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).ToList

            ' Rows of one cargo across firms become a single row here, in the order the cargo
            ' first appears in the query.
            If agruparFirmas Then
                ' A CodigoTCE of Nothing also equals "" in VB, so such rows group by their CODFUN
                ' text. Firm, codes and name come from the first row of each group, which is the
                ' lowest firm because of the ORDER BY. For example, code 10 with 5 vagas in firm 1
                ' and 3 in firm 2 gives one firm-1 row with 8.
                quadroPessoalList = quadroPessoalList.GroupBy(Function(x) If(x.CodigoTCE = "", Convert.ToString(x.CodigoCargo), x.CodigoTCE)).Select(Function(g) New QuadroPessoal With {
                    .Firma = g.First.Firma, .CodigoCargo = g.First.CodigoCargo, .CodigoTCE = g.First.CodigoTCE, .NomeCargo = g.First.NomeCargo,
                    .VagasTotal = g.Sum(Function(x) x.VagasTotal), .VagasProvidas = g.Sum(Function(x) x.VagasProvidas)}).ToList
            End If

            ' The bar runs from 0 up to the row count. On an empty list the maximum is 0 and the
            ' loop does not run.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = quadroPessoalList.Count

            For Each item As QuadroPessoal In quadroPessoalList
                item.Municipio = CadSis.CodMunicipio
                item.CodigoEntidade = CadSis.CodEntidade
                ' No floor is applied, so 2 vagas with 3 active staff give -1.
                item.VagasNaoProvidas = item.VagasTotal - item.VagasProvidas
                ' Every row starts as Pendente. VerificaErro may later mark it Invalido.
                item.Status = EnumHelper.Status.Pendente
                item.StatusDescricao = EnumHelper.Status.Pendente.ToString

                ' Lets the UI thread repaint the progress bar while the loop runs.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next
            ' Reached only on success; after an exception the loading indicator keeps its current
            ' visibility.
            MdiPrincipal.pbLoading.Visible = False

            Return quadroPessoalList
        Catch ex As Exception
            MsgBox("Erro ao Ler Base dos registros de Quadro Pessoal. Favor informar a MILELOR Sistemas!", vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Unbinding and clearing the columns before binding makes the grid rebuild its columns from
    ''' the QuadroPessoal properties. Each name looked up below must match one of those properties.
    ''' </summary>
    Public Shared Sub ArrumaGrid(ByVal quadroPessoalList As List(Of QuadroPessoal))
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()

        MdiPrincipal.CSVGridControl.DataSource = quadroPessoalList

        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True

        MdiPrincipal.CSVGridView.Columns("Firma").Caption = "Firma"
        MdiPrincipal.CSVGridView.Columns("Firma").Width = 50
        MdiPrincipal.CSVGridView.Columns("Firma").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Firma").OptionsColumn.AllowMove = False

        ' These values are the same on every row because they come from the session, so they are
        ' hidden.
        MdiPrincipal.CSVGridView.Columns("Municipio").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidade").Visible = False
        MdiPrincipal.CSVGridView.Columns("Codfunfirma1").Visible = False

        MdiPrincipal.CSVGridView.Columns("CodigoCargo").Caption = "Código"
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").Width = 70
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoCargo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Caption = "Código TCE"
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Width = 80
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("NomeCargo").Caption = "Cargo"
        MdiPrincipal.CSVGridView.Columns("NomeCargo").Width = 300
        MdiPrincipal.CSVGridView.Columns("NomeCargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("NomeCargo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("VagasTotal").Caption = "Total de Vagas"
        MdiPrincipal.CSVGridView.Columns("VagasTotal").Width = 90
        MdiPrincipal.CSVGridView.Columns("VagasTotal").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("VagasTotal").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("VagasProvidas").Caption = "Providas"
        MdiPrincipal.CSVGridView.Columns("VagasProvidas").Width = 80
        MdiPrincipal.CSVGridView.Columns("VagasProvidas").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("VagasProvidas").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("VagasNaoProvidas").Caption = "Não Providas"
        MdiPrincipal.CSVGridView.Columns("VagasNaoProvidas").Width = 80
        MdiPrincipal.CSVGridView.Columns("VagasNaoProvidas").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("VagasNaoProvidas").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Visible = False
    End Sub

    ''' <summary>
    ''' Rebuilds CadSis.dtErro (and an empty CadSis.dtInconsistentes, as nothing comes from a CSV).
    ''' A cargo without a name or without vagas becomes Invalido. Returns the same list, or Nothing
    ''' on any error.
    ''' </summary>
    Public Function VerificaErro(ByVal quadroPessoalList As List(Of QuadroPessoal)) As List(Of QuadroPessoal)
        Try
            Dim Erro As String = ""

            ' The table is rebuilt with its columns but no rows, so the later steps find it
            ' present and empty.
            CadSis.dtInconsistentes = New DataTable
            CadSis.dtInconsistentes.Columns.Add("Codigo")
            CadSis.dtInconsistentes.Columns.Add("Nome")
            ' Rebuilt on each call, so errors from an earlier check do not remain.
            CadSis.dtErro = New DataTable
            CadSis.dtErro.Columns.Add("Codigo")
            CadSis.dtErro.Columns.Add("Descricao")
            CadSis.dtErro.Columns.Add("Erro")

            For Each item As QuadroPessoal In quadroPessoalList
                Erro = ""
                ' A NomeCargo of Nothing also equals "" and is flagged.
                If item.NomeCargo = "" Then Erro &= ", Nome do Cargo"
                ' Only zero is flagged; a negative VagasTotal passes.
                If item.VagasTotal = 0 Then Erro &= ", Quantidade de Vagas"

                If Erro <> "" Then
                    Dim rowerro As DataRow = CadSis.dtErro.NewRow()
                    rowerro("Codigo") = item.CodigoCargo
                    rowerro("Descricao") = item.NomeCargo
                    ' Substring(2) drops the leading ", ". For example, with both missing, ", Nome
                    ' do Cargo, Quantidade de Vagas" becomes "Nome do Cargo, Quantidade de Vagas".
                    rowerro("Erro") = Erro.Substring(2)
                    CadSis.dtErro.Rows.Add(rowerro)

                    ' Items are changed in place. Rows with no error keep their status, so a row
                    ' already marked Invalido stays Invalido.
                    item.Status = EnumHelper.Status.Invalido
                    item.StatusDescricao = EnumHelper.Status.Invalido.ToString
                End If
            Next

            ' Returns the same list instance it was given. A Nothing list fails in the loop and
            ' yields Nothing through the Catch.
            Return quadroPessoalList
        Catch ex As Exception
            MsgBox("Erro ao Verificar registros de Quadro Pessoal. Favor informar a MILELOR Sistemas!", vbCritical)
            Return Nothing
        End Try
    End Function

End Class
