' Asks, through yes/no prompts and input boxes, whether the salary of each political office of the
' current entity was readjusted in the year, and collects the answers as a list of Concessao.
' LerBase chooses the offices from CadSis.TipoEntidade. For type 3 it first asks the database
' through GetTipoCargo which office applies. For each Yes it calls HouveReajuste to read the
' values, and it returns the list or Nothing. ArrumaGrid and ConcessaoXML each take such a list:
' one binds it to the main window's grid, the other writes it as an ISO-8859-1 XML file, validates
' it against a local XSD when present and opens the output folder. All methods read entity, year
' and paths from CadSis and report progress through MdiPrincipal.
Imports System.Text
Imports DevExpress
Imports DevExpress.Utils
Imports Dapper

Public Class ConcessaoBusiness
    Inherits Connection

#Region "Novos Métodos"

    ''' <summary>
    ''' Builds one Concessao per office of the entity type: type 1 gives offices 1 to 3, type 2
    ''' gives 4 and 5, type 3 gives only the office 6 or 7 found by GetTipoCargo. Any other type
    ''' yields an empty list; an exception, no office found or a cancelled prompt yields Nothing.
    ''' </summary>
    Public Function LerBase()
        Try
            ' The list keeps the order in which the offices are asked, and that order becomes the
            ' order of the grid rows and of the ReajusteCargo elements in the XML.
            Dim concessaoList As New List(Of Concessao)
            ' A new Concessao is created after each Add because the list holds the object itself.
            ' Reusing one instance would make every entry show the last office answered.
            Dim concessao As New Concessao

            If CadSis.TipoEntidade = 1 Then
                ' Yes leads to the five inputs in HouveReajuste. Any other answer stores the
                ' office with Reajuste False and no values, which ConcessaoXML writes as
                ' ReajusteNaoConcedido.
                If MsgBox("Houve reajuste salarial para o cargo político 1 - Prefeito Municipal no exercício de " & CadSis.Ano & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    concessao.Cargo = 1
                    ' If HouveReajuste returns Nothing, that Nothing is added and the remaining
                    ' offices are still asked. The list is only rejected after every prompt has
                    ' been answered.
                    concessao = HouveReajuste(concessao)
                Else
                    concessao.Cargo = 1
                    concessao.Reajuste = False
                End If
                concessaoList.Add(concessao)
                concessao = New Concessao
                If MsgBox("Houve reajuste salarial para o cargo político 2 - Vice-Prefeito no exercício de " & CadSis.Ano & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    concessao.Cargo = 2
                    concessao = HouveReajuste(concessao)
                Else
                    concessao.Cargo = 2
                    concessao.Reajuste = False
                End If
                concessaoList.Add(concessao)
                concessao = New Concessao

                ' vbDefaultButton2 makes No the default button for office 3, and also for 6 and 7,
                ' so pressing Enter records no readjustment. Offices 1, 2, 4 and 5 keep Yes as the
                ' default.
                If MsgBox("Houve reajuste salarial para o cargo político 3 - Secretário Municipal no exercício de " & CadSis.Ano & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + vbDefaultButton2) = MsgBoxResult.Yes Then
                    concessao.Cargo = 3
                    concessao = HouveReajuste(concessao)
                Else
                    concessao.Cargo = 3
                    concessao.Reajuste = False
                End If
                concessaoList.Add(concessao)
                concessao = New Concessao
            End If

            ' These are separate If blocks, but TipoEntidade holds one value, so at most one of
            ' them runs. A value outside 1 to 3 leaves the list empty, and an empty list is what
            ' gets returned.
            If CadSis.TipoEntidade = 2 Then
                If MsgBox("Houve reajuste salarial para o cargo político 4 - Presidente da Câmara Municipal no exercício de " & CadSis.Ano & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    concessao.Cargo = 4
                    concessao = HouveReajuste(concessao)
                Else
                    concessao.Cargo = 4
                    concessao.Reajuste = False
                End If
                concessaoList.Add(concessao)
                concessao = New Concessao

                If MsgBox("Houve reajuste salarial para o cargo político 5 - Vereador no exercício de " & CadSis.Ano & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    concessao.Cargo = 5
                    concessao = HouveReajuste(concessao)
                Else
                    concessao.Cargo = 5
                    concessao.Reajuste = False
                End If
                concessaoList.Add(concessao)
                concessao = New Concessao
            End If

            If CadSis.TipoEntidade = 3 Then
                ' The result is an Integer? held as Object: Nothing when no row matched, otherwise
                ' the stored office number.
                Dim tipoCargo As Object = GetTipoCargo()
                If tipoCargo Is Nothing Then
                    MsgBox("Não foi encontrado cargo político de gestor ou dirigente!", MsgBoxStyle.Information)
                    Return Nothing
                End If

                ' The query only selects rows with CargoPolitico 6 or 7, so a non-Nothing value is
                ' handled by one of these two cases.
                Select Case tipoCargo
                    Case Is = 6
                        If MsgBox("Houve reajuste salarial para o cargo político 6 - Gestor no exercício de " & CadSis.Ano & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + vbDefaultButton2) = MsgBoxResult.Yes Then
                            concessao.Cargo = 6
                            concessao = HouveReajuste(concessao)
                        Else
                            concessao.Cargo = 6
                            concessao.Reajuste = False
                        End If
                        concessaoList.Add(concessao)
                        concessao = New Concessao

                    Case Is = 7
                        If MsgBox("Houve reajuste salarial para o cargo político 7 - Dirigente no exercício de " & CadSis.Ano & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + vbDefaultButton2) = MsgBoxResult.Yes Then
                            concessao.Cargo = 7
                            concessao = HouveReajuste(concessao)
                        Else
                            concessao.Cargo = 7
                            concessao.Reajuste = False
                        End If
                        concessaoList.Add(concessao)
                        concessao = New Concessao
                End Select
            End If

            ' HouveReajuste gives Nothing for a cancelled prompt, which the grid and ConcessaoXML
            ' cannot take.
            If concessaoList.Contains(Nothing) Then Return Nothing
            Return concessaoList

        Catch ex As Exception
            ' The exception is dropped without a message of its own. Only a failure inside
            ' GetTipoCargo has already been shown to the user before reaching here.
            Return Nothing
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Marks the given Concessao as readjusted and fills it from five input boxes in turn. The
    ''' month is read before the current value, index and law because their prompts show it as
    ''' month/year. A cancelled InputBox gives "", so cancelling or typing invalid text at any step
    ''' returns Nothing. The fields already set are then lost to the caller, which replaces its
    ''' object with that Nothing.
    ''' </summary>
    Function HouveReajuste(ByVal concessao As Concessao)
        concessao.Reajuste = True

        concessao.ValorAnterior = InputBox("Digite o valor do subsídio referente ao mês anterior ao reajuste!", , )
        ' The value is kept exactly as typed. ConcessaoXML formats it to two decimals only when
        ' writing the file.
        If concessao.ValorAnterior = "" Or Not IsNumeric(concessao.ValorAnterior) Then Return Nothing

        concessao.MesAtual = InputBox("Informe o mês que ocorreu o reajuste, em formato numérico, por exemplo 1,...,12!", , )
        ' Only the numeric form is checked here. An empty or cancelled answer fails IsNumeric and
        ' returns Nothing.
        If Not IsNumeric(concessao.MesAtual) Then Return Nothing

        concessao.ValorAtual = InputBox("Informe o valor do subsídio referente a competência " & concessao.MesAtual & "/" & CadSis.Ano & ", ou seja, o valor reajustado!", , )
        If concessao.ValorAtual = "" Or Not IsNumeric(concessao.ValorAtual) Then Return Nothing

        ' Mid with start 1 and length 100 keeps at most the first 100 characters, and shorter text
        ' is kept whole. An empty answer is rejected by the next line.
        concessao.Indice = Mid(InputBox("Informe o índice que foi reajustado no subsídio referente a competência " & concessao.MesAtual & "/" & CadSis.Ano & "!", , ), 1, 100)
        If concessao.Indice = "" Then Return Nothing

        ' Same as the index, but capped at 25 characters.
        concessao.Legislacao = Mid(InputBox("Informe o número da legislação que foi reajustado o subsídio referente a competência " & concessao.MesAtual & "/" & CadSis.Ano & "!", , ), 1, 25)
        If concessao.Legislacao = "" Then Return Nothing

        Return concessao
    End Function

    ''' <summary>
    ''' Looks up whether the company's register for the current CadSis year and month has office 6
    ''' or 7 flagged with GeraAudesp = 1. The CadSis values are concatenated straight into the SQL
    ''' text.
    ''' </summary>
    Public Function GetTipoCargo()
        Try
            Dim tipoCargo As Integer?
            ' With no matching row SingleOrDefault gives Nothing, and LerBase says that no office
            ' was found. With more than one row, or a database error, it throws: the error is
            ' shown and passed on, so LerBase returns Nothing without that message.
            tipoCargo = Dapper.SqlMapper.Query(Of Integer?)(banco, "SELECT CargoPolitico FROM AFPAI06 WHERE CODEMP = " & CadSis.CodEmp & " AND CODFIRMA = " & CadSis.CodFirma & " AND ANO = " & CadSis.Ano & " AND MES = " & CadSis.Mes & " AND (CARGOPOLITICO = 6 or CARGOPOLITICO = 7) and GeraAudesp = 1").SingleOrDefault

            Return tipoCargo

        Catch ex As Exception
            MsgBox("Erro ao verificar o cargo político de gestor ou dirigente!" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            ' Throw without an operand rethrows the same exception with its original stack.
            Throw

        End Try
    End Function

    ''' <summary>
    ''' Builds the whole document in a StringBuilder and writes it in one step. It then validates
    ''' the file when the schema is found and opens the folder. Any exception along the way ends in
    ''' one generic message.
    ''' </summary>
    Shared Sub ConcessaoXML(ByVal concessaoList As List(Of Concessao))
        Try
            Dim concessao As Concessao
            Dim sFilePath As String

            Dim nomeArquivoFolha As String
            ' The name only carries the day, so a second run on the same day replaces the earlier
            ' file, because FileMode.Create empties an existing one.
            nomeArquivoFolha = "ConcessaoXML-" & Today.ToString("dd-MM-yyyy") & ".xml"

            Dim sb As New StringBuilder
            Dim caminho As String

            caminho = CadSis.CaminhoB & "\Audesp\" & CadSis.NomeEntidade & "\ConcessaoReajusteAgentesPoliticos\" & CadSis.Ano & "\"
            CadSis.VerificaCaminho(caminho)

            ' Opening with FileMode.Create creates or empties the file and yields its full path
            ' through Name. The stream is closed at once so the StreamWriter below can open the
            ' same path.
            Dim arquivo As System.IO.FileStream = New System.IO.FileStream(caminho & nomeArquivoFolha, System.IO.FileMode.Create)
            sFilePath = arquivo.Name
            arquivo.Dispose()

            ' The progress bar goes from 0 to the list count, advancing one step per office
            ' written.
            MdiPrincipal.BarraCarregamento.Properties.Maximum = concessaoList.Count
            MdiPrincipal.BarraCarregamento.EditValue = 0

            sb.AppendLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")
            sb.AppendLine("<reaj:ConcessaoReajusteAgentesPoliticos xmlns:gen=""http://www.tce.sp.gov.br/audesp/xml/generico""")
            sb.AppendLine("xmlns:reaj=""http://www.tce.sp.gov.br/audesp/xml/concessaoreajuste""")
            sb.AppendLine("xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""")
            sb.AppendLine("xsi:schemaLocation=""http://www.tce.sp.gov.br/audesp/xml/concessaoreajuste")
            ' + binds tighter than &, so CadSis.Ano + 1 is added before concatenation. With Ano
            ' 2023 the schema name ends in AP_2024_A.XSD and AnoExercicio is 2024, while
            ' AnoReferencia below stays 2023.
            sb.AppendLine("../concessaoreajuste/AUDESP_CONCESSAOREAJUSTE_AP_" & CadSis.Ano + 1 & "_A.XSD"">")
            sb.AppendLine("    <reaj:Descritor>")
            sb.AppendLine("        <gen:AnoExercicio>" & CadSis.Ano + 1 & "</gen:AnoExercicio>")
            sb.AppendLine("        <gen:TipoDocumento>Concessão de Reajuste de Agentes Políticos</gen:TipoDocumento>")
            sb.AppendLine("        <gen:Entidade>" & CadSis.CodEntidade & "</gen:Entidade>")
            sb.AppendLine("        <gen:Municipio>" & CadSis.CodMunicipio & "</gen:Municipio>")
            sb.AppendLine("        <gen:DataCriacaoXML>" & Today.ToString("yyyy-MM-dd") & "</gen:DataCriacaoXML>")
            sb.AppendLine("        <gen:AnoReferencia>" & CadSis.Ano & "</gen:AnoReferencia>")
            sb.AppendLine("    </reaj:Descritor>")

            For Each concessao In concessaoList
                ' Every entry yields exactly one ReajusteCargo. A readjusted office carries the
                ' ReajusteConcedido values, any other carries the fixed ReajusteNaoConcedido text.
                If concessao.Reajuste = True Then
                    sb.AppendLine("    <reaj:ReajusteCargo>")

                    ' With GeraFirma 1 the office number is suffixed with the company code: office
                    ' 3 with CodFirma 12 is written as 3-12.
                    If CadSis.GeraFirma = 1 Then
                        sb.AppendLine("        <reaj:Cargo>" & concessao.Cargo & "-" & CadSis.CodFirma & "</reaj:Cargo>")
                    Else
                        sb.AppendLine("        <reaj:Cargo>" & concessao.Cargo & "</reaj:Cargo>")
                    End If

                    sb.AppendLine("        <reaj:ReajusteConcedido>")
                    ' SecurityElement.Escape turns <, >, &, " and ' into entities, since the index
                    ' and law fields are free text. The month and values are written without
                    ' escaping.
                    sb.AppendLine("            <reaj:IndiceConcedido>" & System.Security.SecurityElement.Escape(concessao.Indice) & "</reaj:IndiceConcedido>")
                    sb.AppendLine("            <reaj:MesReajuste>" & concessao.MesAtual & "</reaj:MesReajuste>")
                    ' The XML carries a dot as decimal separator and no thousands separator, hence
                    ' the dots are dropped and the comma replaced. The list keeps the values as
                    ' typed, so generating again formats the same values.
                    Dim valorAnterior As String = Replace(Replace(dbPrincipal.FormatDecimal(concessao.ValorAnterior, 2), ".", ""), ",", ".")
                    sb.AppendLine("            <reaj:ValorAnterior>" & valorAnterior & "</reaj:ValorAnterior>")
                    Dim valorAtual As String = Replace(Replace(dbPrincipal.FormatDecimal(concessao.ValorAtual, 2), ".", ""), ",", ".")
                    sb.AppendLine("            <reaj:ValorAtual>" & valorAtual & "</reaj:ValorAtual>")
                    sb.AppendLine("            <reaj:IdentificacaoAto>" & System.Security.SecurityElement.Escape(concessao.Legislacao) & "</reaj:IdentificacaoAto>")
                    sb.AppendLine("        </reaj:ReajusteConcedido>")
                    sb.AppendLine("    </reaj:ReajusteCargo>")

                Else
                    sb.AppendLine("    <reaj:ReajusteCargo>")

                    If CadSis.GeraFirma = 1 Then
                        sb.AppendLine("        <reaj:Cargo>" & concessao.Cargo & "-" & CadSis.CodFirma & "</reaj:Cargo>")
                    Else
                        sb.AppendLine("        <reaj:Cargo>" & concessao.Cargo & "</reaj:Cargo>")
                    End If

                    sb.AppendLine("        <reaj:ReajusteNaoConcedido>Nenhum reajuste concedido</reaj:ReajusteNaoConcedido>")
                    sb.AppendLine("    </reaj:ReajusteCargo>")

                End If
                ' The step is added after each element, whichever branch wrote it.
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next
            sb.AppendLine("</reaj:ConcessaoReajusteAgentesPoliticos>")

            ' The ISO-8859-1 encoding matches the declaration written in the header, so accented
            ' text such as the TipoDocumento value is read back correctly.
            Using outfile As New System.IO.StreamWriter(sFilePath, False, System.Text.Encoding.GetEncoding("ISO-8859-1"))
                outfile.Write(sb.ToString())
            End Using

            ' Validation only runs when the schema for year Ano + 1 exists under the current
            ' user's profile folder. ValidaXML returns "" when it finds no errors.
            If System.IO.File.Exists("C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\concessaoreajuste\AUDESP_CONCESSAOREAJUSTE_AP_" & CadSis.Ano + 1 & "_A.XSD") Then
                Dim msgErro As String
                msgErro = CadSis.ValidaXML(sFilePath, "C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\concessaoreajuste\AUDESP_CONCESSAOREAJUSTE_AP_" & CadSis.Ano + 1 & "_A.XSD")

                If msgErro <> "" Then
                    MsgBox(msgErro, MsgBoxStyle.Exclamation)
                    MdiPrincipal.lblTexto.Text = "Arquivo XML gerado com erros!"
                Else
                    MsgBox("Arquivo XML gerado com sucesso!", MsgBoxStyle.Information)
                    MdiPrincipal.lblTexto.Text = "Arquivo XML gerado com sucesso!"
                End If
            Else
                MsgBox("Não foi possível validar o arquivo XML. O arquivo foi gerado mas 'pode' possuir erros em sua estrutura! Favor verificar o campo 'Caminho XSD Coletor' na tela de Parâmetros Audesp.", MsgBoxStyle.Exclamation)
                MdiPrincipal.lblTexto.Text = "Arquivo XML gerado, mas não validado!"
            End If

            ' Explorer opens the output folder whatever the validation outcome, including when the
            ' schema was missing.
            Shell("explorer " & caminho, AppWinStyle.NormalFocus)

        Catch ex As Exception
            ' The exception text is not shown, only this fixed message.
            MsgBox("Erro ao Gerar XML!", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the main window's shared grid to the list. Columns and data source are cleared and
    ''' refreshed first, so binding the list makes the grid build its columns from the Concessao
    ''' properties. The settings below address the columns by those property names.
    ''' </summary>
    Shared Sub ArrumaGrid(ByVal concessaoList As List(Of Concessao))

        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()
        MdiPrincipal.CSVGridControl.DataSource = concessaoList

        ' The Image column is a narrow fixed column with no caption that cannot be edited, moved,
        ' resized, hidden, sorted, grouped or filtered.
        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowGroup = DefaultBoolean.False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowIncrementalSearch = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowShowHide = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSort = DefaultBoolean.False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.ReadOnly = True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsFilter.AllowAutoFilter = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsFilter.AllowFilter = False

        ' The data columns stay read-only and fixed in place, but can still be sorted and
        ' filtered.
        MdiPrincipal.CSVGridView.Columns("Cargo").Caption = "Cargo"
        MdiPrincipal.CSVGridView.Columns("Cargo").Width = 200
        MdiPrincipal.CSVGridView.Columns("Cargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Cargo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Indice").Caption = "Índice"
        MdiPrincipal.CSVGridView.Columns("Indice").Width = 200
        MdiPrincipal.CSVGridView.Columns("Indice").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Indice").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("MesAtual").Caption = "Mês Atual"
        MdiPrincipal.CSVGridView.Columns("MesAtual").Width = 200
        MdiPrincipal.CSVGridView.Columns("MesAtual").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("MesAtual").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("ValorAnterior").Caption = "Valor Anterior"
        MdiPrincipal.CSVGridView.Columns("ValorAnterior").Width = 250
        MdiPrincipal.CSVGridView.Columns("ValorAnterior").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("ValorAnterior").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("ValorAtual").Caption = "Valor Atual"
        MdiPrincipal.CSVGridView.Columns("ValorAtual").Width = 250
        MdiPrincipal.CSVGridView.Columns("ValorAtual").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("ValorAtual").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Legislacao").Caption = "Legislação"
        MdiPrincipal.CSVGridView.Columns("Legislacao").Width = 250
        MdiPrincipal.CSVGridView.Columns("Legislacao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Legislacao").OptionsColumn.AllowMove = False

        ' Reajuste and Status are bound but hidden.
        MdiPrincipal.CSVGridView.Columns("Reajuste").Caption = "Reajuste"
        MdiPrincipal.CSVGridView.Columns("Reajuste").Width = 100
        MdiPrincipal.CSVGridView.Columns("Reajuste").Visible = False
        MdiPrincipal.CSVGridView.Columns("Reajuste").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Reajuste").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Status").Caption = ""
        MdiPrincipal.CSVGridView.Columns("Status").Width = 100
        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("Status").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Status").OptionsColumn.AllowMove = False

    End Sub

End Class
