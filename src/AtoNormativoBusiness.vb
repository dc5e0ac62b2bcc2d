Imports System.IO
Imports Dapper

''' <summary>
''' Compares the court's CSV of Atos Normativos with the AtosNormativo table and marks each record
''' 0 Invalido, 1 Inconsistente, 2 Pendente or 3 Enviado.
''' </summary>
Public Class AtoNormativoBusiness
    Inherits Connection

    ''' <summary>
    ''' Reads the file chosen in MdiPrincipal.OpenFileDialog1: Município; Entidade; Número; Ano;
    ''' Tipo de Norma; Data de Publicação; Data de Vigência. Lines before the "Município" header
    ''' (the title) and the header itself are skipped. Returns Nothing on any error.
    ''' </summary>
    Public Function LerCSV() As List(Of AtoNormativo)
        ' A data row with fewer than seven fields raises an index error that the inner handler
        ' does not catch, so it ends the read here and the whole list is discarded.
        Try
            Dim atoNormativoList As New List(Of AtoNormativo)
            ' False until the "Município" header row, so title lines above it are ignored; without
            ' that row the result is an empty list.
            Dim cabecalho As Boolean = False

            Dim fileCSV As New FileInfo(MdiPrincipal.OpenFileDialog1.FileName)
            ' The header match below needs the file to be in the platform's default encoding,
            ' which Encoding.Default selects.
            Dim MyReader As New FileIO.TextFieldParser(fileCSV.FullName, System.Text.Encoding.Default)
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.Delimiters = New String() {";"}
            MyReader.HasFieldsEnclosedInQuotes = True

            While Not MyReader.EndOfData
                ' Only a malformed line is skipped; parsing continues with the next.
                Try
                    Dim currentRow As String() = MyReader.ReadFields()

                    If currentRow(0) = "Município" Then
                        cabecalho = True
                    ElseIf cabecalho And currentRow(0) <> "" Then
                        Dim atoNormativo As New AtoNormativo
                        atoNormativo.Municipio = currentRow(0)
                        atoNormativo.NomeEntidade = currentRow(1)
                        atoNormativo.Numero = currentRow(2)
                        ' Número and Ano stay as text, so the lookup here and the match in LerBase
                        ' compare them as strings.
                        atoNormativo.Ano = currentRow(3)
                        ' The type name becomes its code, as stored in AtosNormativo.Tipo.
                        atoNormativo.TipoNorma = New HistoricoVagasBusiness().BuscaTipoNorma(currentRow(4))
                        ' Dates are kept as cell text; Insert converts them with CDate, and
                        ' VerificaErro only checks that they are not empty.
                        atoNormativo.DataPublicacao = currentRow(5)
                        atoNormativo.DataVigencia = currentRow(6)

                        'Verifica no Banco se já existe o ato, através do Número, Ano e Tipo
                        Dim total As Integer = banco.Query(Of Integer)("SELECT COUNT (*) FROM AtosNormativo WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND Numero = @Numero AND Ano = @Ano AND Tipo = @Tipo",
                            New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Numero = atoNormativo.Numero, .Ano = atoNormativo.Ano, .Tipo = atoNormativo.TipoNorma}).FirstOrDefault

                        ' The count requires Número, Ano and Tipo to match together within the
                        ' current company and firm; zero means the court lists an act that
                        ' AtosNormativo lacks.
                        If total = 0 Then
                            atoNormativo.Status = EnumHelper.Status.Inconsistente
                            atoNormativo.StatusDescricao = EnumHelper.Status.Inconsistente.ToString
                            atoNormativo.Image = My.Resources.cancel_blue
                            ' Also incremented by AgentePublicoBusiness and never reset here, so
                            ' it adds to whatever value it held before the call.
                            CadSis.Total += 1
                        Else
                            atoNormativo.Status = EnumHelper.Status.Enviado
                            atoNormativo.StatusDescricao = EnumHelper.Status.Enviado.ToString
                            atoNormativo.Image = My.Resources.ok
                        End If

                        atoNormativoList.Add(atoNormativo)
                    End If
                Catch ex As FileIO.MalformedLineException
                End Try

                ' The bar advances once per line read, title and header included; its Maximum is
                ' not set in this method.
                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            End While
            MyReader.Close()

            Application.DoEvents()
            MdiPrincipal.pbLoading.Visible = False
            Return atoNormativoList
        Catch ex As Exception
            MsgBox("Erro ao Ler CSV de Atos Normativos. Favor informar a MILELOR Sistemas!", vbCritical)
            ' Nothing, not an empty list, signals failure; LerBase needs a real list to compare
            ' against.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends to the list it receives, as Pendente, every act of the current company and firm
    ''' that has no row with the same Número, Ano and Tipo in it. Returns Nothing on any error.
    ''' </summary>
    Public Function LerBase(ByVal atoNormativoList As List(Of AtoNormativo)) As List(Of AtoNormativo)
        Try
            ' Unlike the agents, acts are not limited to CadSis.Ano or CadSis.Mes: every act of
            ' the company and firm is read, oldest year first, with Tipo aliased so Dapper fills
            ' TipoNorma.
            Dim atos As List(Of AtoNormativo) = banco.Query(Of AtoNormativo)("SELECT Numero, Ano, Tipo AS TipoNorma, DataPublicacao, DataVigencia FROM AtosNormativo WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma ORDER BY Ano, Numero",
                New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma}).ToList

            ' The bar restarts at zero and now counts database acts.
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = atos.Count

            For Each ato As AtoNormativo In atos
                ' Dates become short date text, as the CSV shows them.
                If Convert.ToString(ato.DataPublicacao) <> "" Then
                    ' ToShortDateString uses the current culture, for example dd/MM/yyyy under
                    ' pt-BR, while a null date stays empty because Convert.ToString gives "" for
                    ' it.
                    ato.DataPublicacao = CDate(ato.DataPublicacao).ToShortDateString
                End If
                If Convert.ToString(ato.DataVigencia) <> "" Then
                    ato.DataVigencia = CDate(ato.DataVigencia).ToShortDateString
                End If

                ' All three keys must be equal as strings; because matching acts are appended to
                ' this same list, a second query row with the same Número, Ano and Tipo finds the
                ' first and is skipped.
                Dim cont As Integer = atoNormativoList.Where(Function(x) x.Numero = ato.Numero And x.Ano = ato.Ano And x.TipoNorma = ato.TipoNorma).Count
                If cont = 0 Then
                    ato.Image = My.Resources.warning
                    ' The query selects no municipality or entity, so these come from CadSis for
                    ' every added act.
                    ato.Municipio = CadSis.CodMunicipio
                    ato.NomeEntidade = CadSis.NomeEntidade
                    ato.Status = EnumHelper.Status.Pendente
                    ato.StatusDescricao = EnumHelper.Status.Pendente.ToString
                    ' The received list is extended in place and returned as the same object.
                    atoNormativoList.Add(ato)
                End If

                Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next
            MdiPrincipal.pbLoading.Visible = False

            Return atoNormativoList
        Catch ex As Exception
            MsgBox("Erro ao Ler Base dos registros de Atos Normativos. Favor informar a MILELOR Sistemas!", vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Columns are cleared and the grid unbound first, so rebinding creates one column per
    ''' AtoNormativo property; the names used below must match those properties.
    ''' </summary>
    Public Shared Sub ArrumaGrid(ByVal atoNormativoList As List(Of AtoNormativo))
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()

        ' Sorted by Status only; OrderBy is stable, so within a status the rows keep the list
        ' order: file order for CSV acts, Ano then Número for database acts.
        MdiPrincipal.CSVGridControl.DataSource = atoNormativoList.OrderBy(Function(x) x.Status).ToList

        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True

        MdiPrincipal.CSVGridView.Columns("Municipio").Visible = False
        MdiPrincipal.CSVGridView.Columns("NomeEntidade").Visible = False

        MdiPrincipal.CSVGridView.Columns("Numero").Caption = "Número"
        MdiPrincipal.CSVGridView.Columns("Numero").Width = 100
        MdiPrincipal.CSVGridView.Columns("Numero").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Numero").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Ano").Caption = "Ano"
        MdiPrincipal.CSVGridView.Columns("Ano").Width = 80
        MdiPrincipal.CSVGridView.Columns("Ano").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Ano").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("TipoNorma").Caption = "Tipo de Norma"
        MdiPrincipal.CSVGridView.Columns("TipoNorma").Width = 120
        MdiPrincipal.CSVGridView.Columns("TipoNorma").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("TipoNorma").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataPublicacao").Caption = "Data de Publicação"
        MdiPrincipal.CSVGridView.Columns("DataPublicacao").Width = 150
        MdiPrincipal.CSVGridView.Columns("DataPublicacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataPublicacao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataVigencia").Caption = "Data de Vigência"
        MdiPrincipal.CSVGridView.Columns("DataVigencia").Width = 150
        MdiPrincipal.CSVGridView.Columns("DataVigencia").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataVigencia").OptionsColumn.AllowMove = False

        ' The status number and text are hidden; the icon column alone shows each row's state.
        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Visible = False
    End Sub

    ''' <summary>
    ''' Rebuilds CadSis.dtErro and CadSis.dtInconsistentes. A record missing Número, Ano, Tipo or a
    ''' date becomes Invalido; the remaining Inconsistente records go to dtInconsistentes.
    ''' </summary>
    Public Function VerificaErro(ByVal atoNormativoList As List(Of AtoNormativo)) As Boolean
        Try
            Dim Erro As String = ""

            ' Both tables are replaced on each call, with act columns in place of the agent
            ' columns that AgentePublicoBusiness.VerificaErros sets.
            CadSis.dtInconsistentes = New DataTable
            CadSis.dtInconsistentes.Columns.Add("Numero")
            CadSis.dtInconsistentes.Columns.Add("Ano")
            CadSis.dtInconsistentes.Columns.Add("Tipo")
            ' DataP and DataV hold the publication and validity dates under names unlike the
            ' properties.
            CadSis.dtInconsistentes.Columns.Add("DataP")
            CadSis.dtInconsistentes.Columns.Add("DataV")
            CadSis.dtErro = New DataTable
            CadSis.dtErro.Columns.Add("Codigo")
            CadSis.dtErro.Columns.Add("Descricao")
            CadSis.dtErro.Columns.Add("Erro")

            For Each ato As AtoNormativo In atoNormativoList
                Erro = ""
                ' VB's = treats a Nothing string as "", so missing and empty values are both
                ' reported.
                If ato.Numero = "" Then Erro &= ", Número"
                If ato.Ano = "" Then Erro &= ", Ano"
                If ato.TipoNorma = "" Then Erro &= ", Tipo de Norma"
                If Convert.ToString(ato.DataPublicacao) = "" Then Erro &= ", Data de Publicação"
                If Convert.ToString(ato.DataVigencia) = "" Then Erro &= ", Data de Vigência"

                ' Example: act 10 of 2020 with no dates gets Codigo "10 / 2020" and Erro "Data de
                ' Publicação, Data de Vigência" once Substring(2) drops the leading ", ".
                If Erro <> "" Then
                    Dim rowerro As DataRow = CadSis.dtErro.NewRow()
                    rowerro("Codigo") = ato.Numero & " / " & ato.Ano
                    rowerro("Descricao") = ato.TipoNorma
                    rowerro("Erro") = Erro.Substring(2)
                    CadSis.dtErro.Rows.Add(rowerro)

                    ' Invalido overrides the status set while reading; Image is not updated here.
                    ato.Status = EnumHelper.Status.Invalido
                    ato.StatusDescricao = EnumHelper.Status.Invalido.ToString
                ElseIf ato.Status = EnumHelper.Status.Inconsistente Then
                    Dim rowInconsistente As DataRow = CadSis.dtInconsistentes.NewRow()
                    rowInconsistente("Numero") = ato.Numero
                    rowInconsistente("Ano") = ato.Ano
                    rowInconsistente("Tipo") = ato.TipoNorma
                    rowInconsistente("DataP") = ato.DataPublicacao
                    rowInconsistente("DataV") = ato.DataVigencia
                    CadSis.dtInconsistentes.Rows.Add(rowInconsistente)
                End If
            Next

            ' True only means the check ran; the errors found are in CadSis.dtErro.
            Return True
        Catch ex As Exception
            MsgBox("Erro ao Verificar registros de Atos Normativos. Favor informar a MILELOR Sistemas!", vbCritical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one act into AtosNormativo for the current company and firm. Returns False on any
    ''' error without a message.
    ''' </summary>
    Public Function Insert(ByVal atoNormativo As AtoNormativo) As Boolean
        Try
            ' CDate parses the text dates with the current culture, so a short date from LerBase
            ' or the file converts back, while an empty or unparsable date throws and the function
            ' returns False. Descricao is always written empty, and the row is stamped with the
            ' user, the machine name and the current time.
            banco.Execute("INSERT INTO AtosNormativo (CODEMP,CODFIRMA,Numero,Ano,Tipo,Descricao,DataPublicacao,DataVigencia,Usuario,Maquina,DataHora) VALUES(@CodEmp,@CodFirma,@Numero,@Ano,@TipoNorma,@Descricao,@DataPublicacao,@DataVigencia,@Usuario,@Maquina,@DataHora)",
                New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Numero = atoNormativo.Numero, .Ano = atoNormativo.Ano, .TipoNorma = atoNormativo.TipoNorma,
                          .Descricao = "", .DataPublicacao = CDate(atoNormativo.DataPublicacao), .DataVigencia = CDate(atoNormativo.DataVigencia),
                          .Usuario = CadSis.USUARIO, .Maquina = Environment.MachineName, .DataHora = Now})
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
