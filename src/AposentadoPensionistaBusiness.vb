' Reads retiree and pensioner rows for the current company, year and month from AFPAI07 joined to
' AFPAI09, shows them in the main form's grid, and writes them out as an ISO-8859-1 XML register
' file. LerBase builds the in-memory list, reducing CPF to digits, rewriting dates as yyyy-MM-dd
' and dropping repeats. ArrumaGrid binds that list to the grid. AposentadoPensionistaXML takes the
' Pendente entries, validates them, groups them by CPF and writes the file, then calls Update to
' stamp the database rows so that a later LerBase skips them. Company and period come from CadSis,
' and progress and problems go to MdiPrincipal controls and message boxes.
Imports Dapper

Public Class AposentadoPensionistaBusiness
    Inherits Connection


    ''' <summary>
    ''' Rebinds the grid to the given list, then styles its columns by property name. Clearing the
    ''' columns and the data source first lets the grid create its columns again from
    ''' AposentadoPensionista on the new binding. Every name used below must therefore match a
    ''' property of that type.
    ''' </summary>
    Public Shared Sub ArrumaGrid(aposentadoList As List(Of AposentadoPensionista))

        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()
        MdiPrincipal.CSVGridControl.DataSource = aposentadoList


        ' The Image column holds the icon set in LerBase. It is fixed at 25 pixels and locked
        ' against editing, moving, sizing, sorting, grouping, incremental search and filtering.
        MdiPrincipal.CSVGridView.Columns("Image").Caption = " "
        MdiPrincipal.CSVGridView.Columns("Image").Width = 25
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowIncrementalSearch = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowMove = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowShowHide = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSize = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.FixedWidth = True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsColumn.ReadOnly = True
        MdiPrincipal.CSVGridView.Columns("Image").OptionsFilter.AllowAutoFilter = False
        MdiPrincipal.CSVGridView.Columns("Image").OptionsFilter.AllowFilter = False

        MdiPrincipal.CSVGridView.Columns("Nome").Caption = "Nome"
        MdiPrincipal.CSVGridView.Columns("Nome").Width = 560
        MdiPrincipal.CSVGridView.Columns("Nome").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Nome").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Tipo").Caption = "Tipo"
        MdiPrincipal.CSVGridView.Columns("Tipo").Width = 200
        MdiPrincipal.CSVGridView.Columns("Tipo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Tipo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CPF").Caption = "CPF"
        MdiPrincipal.CSVGridView.Columns("CPF").Width = 200
        MdiPrincipal.CSVGridView.Columns("CPF").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CPF").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataNascimento").Caption = "Data de Nascimento"
        MdiPrincipal.CSVGridView.Columns("DataNascimento").Width = 200
        MdiPrincipal.CSVGridView.Columns("DataNascimento").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataNascimento").OptionsColumn.AllowMove = False

        ' The function codes, the origin post, Status and CodFirma stay bound but hidden. The XML
        ' export, the Pendente filter and the database update read them, but they are not shown to
        ' the user.
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioFuncao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioFuncao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioFuncao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeFuncao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeFuncao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeFuncao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CargoOrigem").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CargoOrigem").Width = 100
        MdiPrincipal.CSVGridView.Columns("CargoOrigem").Visible = False
        MdiPrincipal.CSVGridView.Columns("CargoOrigem").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CargoOrigem").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("DataAdmissao").Caption = "Data da Admissão"
        MdiPrincipal.CSVGridView.Columns("DataAdmissao").Width = 200
        MdiPrincipal.CSVGridView.Columns("DataAdmissao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("DataAdmissao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Status").Caption = ""
        MdiPrincipal.CSVGridView.Columns("Status").Width = 100
        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("Status").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Status").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodFirma").Visible = False


    End Sub

    ''' <summary>
    ''' Fills and returns aposentadoList from the database. It reuses the caller's list after
    ''' clearing it, or creates one when Nothing is passed. The sql fragment is inserted verbatim
    ''' right after the company condition, so it must be empty or start with a space and AND. An
    ''' unparseable date returns the list as built so far, and any exception returns Nothing.
    ''' </summary>
    Public Function LerBase(aposentadoList As List(Of AposentadoPensionista), sql As String) As List(Of AposentadoPensionista)

        Try

            If aposentadoList Is Nothing Then
                aposentadoList = New List(Of AposentadoPensionista)
            Else
                aposentadoList.Clear()
            End If

            ' Until the query returns and the progress bar is set, this label is the only feedback
            ' the user sees.
            MdiPrincipal.lblTexto.Text = "Efetuando leitura da base de dados de aposentado e pensionista..."

            ' Only rows with Ativid 0, one of the listed movement types and a null AudespPensao
            ' are read. Update fills that column, so rows already exported stay out of later
            ' reads.
            Dim varSql As String = ("SELECT " &
                "    A7.CODFIRMA, " &
                "    A9.NOME, " &
                "    A9.CPF, " &
                "    A7.TIPOPREV AS Tipo, " &
                "    A9.DTNASC AS DataNascimento, " &
                "    A7.CargoOrigem, " &
                "    A7.DtaAdmissao AS DataAdmissao " &
                "FROM AFPAI07 A7 " &
                "INNER JOIN AFPAI09 A9 " &
                "    ON A9.CODEMP = A7.CODEMP " &
                "    AND A9.CODFIRMA = A7.CODFIRMA " &
                "    AND A9.CHAPA = A7.CHAPA " &
                "WHERE A9.CODEMP = @CodEmp" & sql &
                " AND A7.ANO = @Ano" &
                " AND A7.MES = @Mes" &
                " AND A7.ATIVID = 0" &
                " AND A7.TIPMOVTO IN (6, 7, 9, 10, 17, 18, 19, 21, 23, 24)" &
                " AND A7.AudespPensao IS NULL")

            ' Dapper maps columns to properties by name, which is why the Tipo, DataNascimento and
            ' DataAdmissao aliases are needed. The progress maximum is the raw row count, and the
            ' bar advances once per row, duplicates included, so it ends full.
            Dim aposentadoPensionistaList = banco.Query(Of AposentadoPensionista)(varSql, New With {.CodEmp = CadSis.CodEmp, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).ToList
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = aposentadoPensionistaList.Count

            For Each aposentado In aposentadoPensionistaList

                ' CPF is reduced to its digits so the duplicate check and the later grouping
                ' compare like with like; for example 123.456.789-09 becomes 12345678909.
                Dim cpfAposentado As String = SomenteNumeros(Convert.ToString(aposentado.CPF))
                aposentado.CPF = cpfAposentado

                ' The date is read as text, checked with IsDate and rewritten as yyyy-MM-dd, with
                ' parsing under the current culture. For example, 07/03/1950 00:00:00 in a dd/MM
                ' culture becomes 1950-03-07. A blank value becomes an empty string.
                Dim dataNascimentoBanco As String = Convert.ToString(aposentado.DataNascimento).Trim()

                If Not String.IsNullOrWhiteSpace(dataNascimentoBanco) Then

                    If IsDate(dataNascimentoBanco) Then
                        aposentado.DataNascimento = CDate(dataNascimentoBanco).ToString("yyyy-MM-dd")
                    Else

                        ' A bad date stops the whole read. The message names the person, and only
                        ' the rows already accepted are returned.
                        MsgBox("A data de nascimento é inválida." &
                            vbCrLf & "Nome: " & Convert.ToString(aposentado.Nome) &
                            vbCrLf & "CPF: " & cpfAposentado &
                            vbCrLf & "Data informada: " & dataNascimentoBanco,
                            MsgBoxStyle.Exclamation)

                        Return aposentadoList
                    End If

                Else
                    aposentado.DataNascimento = String.Empty
                End If

                Dim dataAdmissaoBanco As String = Convert.ToString(aposentado.DataAdmissao).Trim()

                If Not String.IsNullOrWhiteSpace(dataAdmissaoBanco) Then

                    If IsDate(dataAdmissaoBanco) Then
                        aposentado.DataAdmissao = CDate(dataAdmissaoBanco).ToString("yyyy-MM-dd")
                    Else

                        MsgBox("A data de aposentadoria ou pensão é inválida." &
                            vbCrLf & "Nome: " & Convert.ToString(aposentado.Nome) &
                            vbCrLf & "CPF: " & cpfAposentado &
                            vbCrLf & "Data informada: " & dataAdmissaoBanco,
                            MsgBoxStyle.Exclamation)

                        Return aposentadoList
                    End If

                Else
                    aposentado.DataAdmissao = String.Empty
                End If

                ' A row counts as a repeat when its CPF, admission date and birth date all equal
                ' those of an entry already kept. Two rows for one person with the same dates
                ' collapse into one, while different admission dates keep both. This works because
                ' kept entries were normalized the same way.
                Dim jaExiste As Boolean = aposentadoList.Any(Function(x)
                                                                 Return SomenteNumeros(Convert.ToString(x.CPF)) = cpfAposentado AndAlso
                                                                       Convert.ToString(x.DataAdmissao).Trim() = aposentado.DataAdmissao AndAlso
                                                                       Convert.ToString(x.DataNascimento).Trim() = aposentado.DataNascimento
                                                             End Function)

                If Not jaExiste Then
                    ' Each new entry gets the warning icon, the municipality and entity codes of
                    ' the current configuration as strings, and Pendente status, which is what the
                    ' XML export selects on.
                    aposentado.Image = My.Resources.warning
                    aposentado.CodigoMunicipioFuncao = Convert.ToString(CadSis.CodMunicipio)
                    aposentado.CodigoEntidadeFuncao = Convert.ToString(CadSis.CodEntidade)
                    aposentado.Status = EnumHelper.Status.Pendente
                    aposentadoList.Add(aposentado)
                End If

                ' DoEvents lets the form repaint the label and the progress bar during a long
                ' loop.
                System.Windows.Forms.Application.DoEvents()
                MdiPrincipal.BarraCarregamento.EditValue = CInt(MdiPrincipal.BarraCarregamento.EditValue) + 1

            Next

            Return aposentadoList

        Catch ex As Exception

            MsgBox("Erro ao ler a base de dados de aposentados e pensionistas." + vbCrLf +
                   "Favor informar a MILELOR Sistemas." + vbCrLf + vbCrLf +
                   ex.Message, MsgBoxStyle.Critical)

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Exports the Pendente entries to the XML file. Every check runs before the file is opened,
    ''' and each failure ends in Exit Sub. So whenever a validation message appears, no file is
    ''' written and no database row is marked.
    ''' </summary>
    Public Shared Sub AposentadoPensionistaXML(aposentadoList As List(Of AposentadoPensionista))

        Try

            If aposentadoList Is Nothing Then

                MsgBox("A lista de aposentados e pensionistas não foi informada.", MsgBoxStyle.Exclamation)
                Exit Sub

            End If

            ' Only Pendente entries are exported. When none remain, the user is told the data has
            ' already been generated.
            Dim aposentadoPensionistaParaXML As List(Of AposentadoPensionista) =
    aposentadoList.Where(Function(x) x.Status = EnumHelper.Status.Pendente).ToList

            If aposentadoPensionistaParaXML.Count = 0 Then
                MsgBox("Os dados já foram gerados!", MsgBoxStyle.Information)
                Exit Sub
            End If

            Dim bsnAposentadoPensionista As New AposentadoPensionistaBusiness

            For Each aposentadoPensionista In aposentadoPensionistaParaXML

                ' All CPFs are checked before any XML is built. A blank CPF, or one that is not
                ' exactly 11 digits after stripping, stops the export.
                Dim cpfAposentado As String = SomenteNumeros(Convert.ToString(aposentadoPensionista.CPF))

                If String.IsNullOrWhiteSpace(cpfAposentado) Then
                    MsgBox("Existe um aposentado ou pensionista sem CPF informado.", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If

                If cpfAposentado.Length <> 11 Then
                    MsgBox("CPF inválido: " & cpfAposentado & ". O CPF deve possuir 11 números.", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If

            Next

            ' Grouping by the digit-only CPF gives one ListaAposentadoriasPensoes element per
            ' person, with one DadosAposentadoriaPensao child for each entry in the group.
            Dim aposentadoPensionistaAgrupado As List(Of IGrouping(Of String, AposentadoPensionista)) =
                aposentadoPensionistaParaXML.
                GroupBy(Function(x) SomenteNumeros(x.CPF)).
                ToList

            If aposentadoPensionistaAgrupado.Count = 0 Then
                MsgBox("Não existem aposentados ou pensionistas válidos para gerar o XML.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim xmlBuilder As New Text.StringBuilder

            ' The file name carries only today's date. The StreamWriter below opens with append
            ' set to False, so a second export on the same day replaces the earlier file.
            Dim nomeXML As String = "AposentadoPensionistaXML-" & Today.ToString("dd-MM-yyyy") & ".xml"
            Dim caminhoXML As String = CadSis.CaminhoB & "\Audesp\" & CadSis.NomeEntidade & "\AposentadoPensionista\" & CadSis.Ano & "\"
            CadSis.VerificaCaminho(caminhoXML)

            Dim caminhoArquivoXML As String = IO.Path.Combine(caminhoXML, nomeXML)

            ' Here the progress maximum is the number of CPF groups, and the bar advances once per
            ' group.
            With MdiPrincipal
                .lblTexto.Text = "Gerando XML de Cadastro de Aposentados e Pensionistas..."
                .BarraCarregamento.EditValue = 0
                .BarraCarregamento.Properties.Maximum = aposentadoPensionistaAgrupado.Count

                ' The declared ISO-8859-1 encoding matches the encoding the StreamWriter uses when
                ' it saves the text.
                xmlBuilder.AppendLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")

                xmlBuilder.AppendLine("<cap:CadastroAposentadosPensionistas")
                xmlBuilder.AppendLine("    xmlns:gen=""http://www.tce.sp.gov.br/audesp/xml/generico""")
                xmlBuilder.AppendLine("    xmlns:cap=""http://www.tce.sp.gov.br/audesp/xml/remuneracao""")
                xmlBuilder.AppendLine("    xmlns:ap=""http://www.tce.sp.gov.br/audesp/xml/atospessoal""")
                xmlBuilder.AppendLine("    xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""")
                ' The schema file name includes the exercise year, as does the local XSD path used
                ' for validation further down.
                xmlBuilder.AppendLine("xsi:schemaLocation=""http://www.tce.sp.gov.br/audesp/xml/remuneracao ../cadastroaposentados/AUDESP_CADASTRO_APOSENTADOS_PENSIONISTAS_" & CadSis.Ano & "_A.XSD"">")

                xmlBuilder.AppendLine("    <cap:Descritor>")
                xmlBuilder.AppendLine("        <gen:AnoExercicio>" & CadSis.Ano & "</gen:AnoExercicio>")
                xmlBuilder.AppendLine("        <gen:TipoDocumento>Cadastro de Aposentados e Pensionistas</gen:TipoDocumento>")
                xmlBuilder.AppendLine("        <gen:Entidade>" & CadSis.CodEntidade & "</gen:Entidade>")
                xmlBuilder.AppendLine("        <gen:Municipio>" & CadSis.CodMunicipio & "</gen:Municipio>")
                xmlBuilder.AppendLine("        <gen:DataCriacaoXML>" & Now.ToString("yyyy-MM-dd") & "</gen:DataCriacaoXML>")
                xmlBuilder.AppendLine("    </cap:Descritor>")

                For Each grupo In aposentadoPensionistaAgrupado

                    ' Name and birth date come only from the first entry of the group. The other
                    ' entries for the same CPF add just their function data.
                    Dim aposentadoPensionista1 As AposentadoPensionista = grupo.First

                    Dim cpf1 As String = grupo.Key
                    Dim nome1 As String = Convert.ToString(aposentadoPensionista1.Nome).Trim()

                    If String.IsNullOrWhiteSpace(nome1) Then

                        MsgBox("O nome do aposentado ou pensionista não foi informado." & vbCrLf &
                               "CPF: " & cpf1,
                               MsgBoxStyle.Exclamation)

                        Exit Sub

                    End If

                    ' The name is uppercased and passed through CadSis.TiraGraficos before it is
                    ' escaped into the element.
                    nome1 = CadSis.TiraGraficos(nome1.ToUpper)

                    Dim dataNascimento1 As String = Convert.ToString(aposentadoPensionista1.DataNascimento).Trim()

                    If String.IsNullOrWhiteSpace(dataNascimento1) Then

                        MsgBox("A data de nascimento não foi informada." & vbCrLf &
                               "Nome: " & nome1 & vbCrLf &
                               "CPF: " & cpf1,
                               MsgBoxStyle.Exclamation)

                        Exit Sub

                    End If

                    If Not IsDate(dataNascimento1) Then

                        MsgBox("A data de nascimento é inválida." & vbCrLf &
                               "Nome: " & nome1 & vbCrLf &
                               "CPF: " & cpf1 & vbCrLf &
                               "Data informada: " & dataNascimento1,
                               MsgBoxStyle.Exclamation)

                        Exit Sub

                    End If

                    ' LerBase already stored the date as yyyy-MM-dd. It is parsed and formatted
                    ' again here so the element always has that form.
                    Dim dataNasc As Date = CDate(dataNascimento1)

                    xmlBuilder.AppendLine("    <cap:ListaAposentadoriasPensoes>")
                    xmlBuilder.AppendLine("        <cap:Nome>" & EscaparXML(nome1) & "</cap:Nome>")
                    xmlBuilder.AppendLine("        <cap:CPF Tipo=""02"">")
                    xmlBuilder.AppendLine("            <gen:Numero>" & cpf1 & "</gen:Numero>")
                    xmlBuilder.AppendLine("        </cap:CPF>")
                    xmlBuilder.AppendLine("        <cap:DataNascimento>" & dataNasc.ToString("yyyy-MM-dd") & "</cap:DataNascimento>")

                    For Each aposentadoPensionista In grupo

                        ' Each entry must carry both function codes. LerBase copies them from
                        ' CadSis, so a blank one here means the configured code was blank.
                        Dim codigoMunicipioFuncao As String = Convert.ToString(aposentadoPensionista.CodigoMunicipioFuncao).Trim()
                        Dim codigoEntidadeFuncao As String = Convert.ToString(aposentadoPensionista.CodigoEntidadeFuncao).Trim()

                        If String.IsNullOrWhiteSpace(codigoMunicipioFuncao) Then
                            MsgBox("O código do município da função não foi informado." & vbCrLf &
                                   "Nome: " & nome1 & vbCrLf &
                                   "CPF: " & cpf1,
                                   MsgBoxStyle.Exclamation)
                            Exit Sub
                        End If

                        If String.IsNullOrWhiteSpace(codigoEntidadeFuncao) Then
                            MsgBox("O código da entidade da função não foi informado." & vbCrLf &
                                   "Nome: " & nome1 & vbCrLf &
                                   "CPF: " & cpf1,
                                   MsgBoxStyle.Exclamation)
                            Exit Sub
                        End If

                        Dim cargoOrigem As String = aposentadoPensionista.CargoOrigem

                        xmlBuilder.AppendLine("        <cap:DadosAposentadoriaPensao>")
                        xmlBuilder.AppendLine("            <cap:MunicipioEntidade>")
                        xmlBuilder.AppendLine("                <gen:codigoMunicipio>" & EscaparXML(codigoMunicipioFuncao) & "</gen:codigoMunicipio>")
                        xmlBuilder.AppendLine("                <gen:codigoEntidade>" & EscaparXML(codigoEntidadeFuncao) & "</gen:codigoEntidade>")
                        xmlBuilder.AppendLine("            </cap:MunicipioEntidade>")

                        ' An empty origin post writes the empty SemInformacaoDeCargo element in
                        ' place of CargoOrigem.
                        If Not String.IsNullOrWhiteSpace(cargoOrigem) Then
                            cargoOrigem = CadSis.TiraGraficos(cargoOrigem.ToUpper)
                            xmlBuilder.AppendLine("            <cap:CargoOrigem>" & EscaparXML(cargoOrigem) & "</cap:CargoOrigem>")
                        Else
                            xmlBuilder.AppendLine("            <cap:SemInformacaoDeCargo />")
                        End If

                        Dim dataAposentadoriaPensao As String = Convert.ToString(aposentadoPensionista.DataAdmissao).Trim()

                        ' The retirement or pension date element is optional. A blank DataAdmissao
                        ' leaves it out, while a value that is not a date stops the export.
                        If Not String.IsNullOrWhiteSpace(dataAposentadoriaPensao) Then

                            If Not IsDate(dataAposentadoriaPensao) Then

                                MsgBox("A data de aposentadoria ou pensão é inválida." & vbCrLf &
                                       "Nome: " & nome1 & vbCrLf &
                                       "CPF: " & cpf1 & vbCrLf &
                                       "Data informada: " & dataAposentadoriaPensao,
                                       MsgBoxStyle.Exclamation)

                                Exit Sub

                            End If

                            Dim dataAposPensao As Date = CDate(dataAposentadoriaPensao)

                            xmlBuilder.AppendLine("            <cap:DataAposentadoriaPensao>" & dataAposPensao.ToString("yyyy-MM-dd") & "</cap:DataAposentadoriaPensao>")

                        End If

                        xmlBuilder.AppendLine("        </cap:DadosAposentadoriaPensao>")

                    Next

                    xmlBuilder.AppendLine("    </cap:ListaAposentadoriasPensoes>")

                    .BarraCarregamento.EditValue = CInt(.BarraCarregamento.EditValue) + 1

                Next

                xmlBuilder.AppendLine("</cap:CadastroAposentadosPensionistas>")

                Using writer As New IO.StreamWriter(caminhoArquivoXML, False, Text.Encoding.GetEncoding("ISO-8859-1"))
                    writer.Write(xmlBuilder.ToString())
                End Using

                ' Only now that the file is written are the rows stamped with today's date in
                ' AudespPensao; from then on LerBase no longer returns them.
                bsnAposentadoPensionista.Update(aposentadoPensionistaParaXML)

                ' Validation runs after the file is written and the rows are marked. A schema
                ' error or a missing XSD therefore leaves both the file and the database stamp in
                ' place. The XSD is looked for under the current Windows user's profile folder.
                Dim caminhoXsdPadrao As String = "C:\Users\" & Environment.UserName & "\.coletor\cfg\Parametros\xsd\cadastroaposentados\AUDESP_CADASTRO_APOSENTADOS_PENSIONISTAS_" & CadSis.Ano & "_A.XSD"

                If IO.File.Exists(caminhoXsdPadrao) Then
                    ' CadSis.ValidaXML is taken to report success with an empty string. Any other
                    ' text is shown to the user as the error.
                    Dim erroValidacao As String = CadSis.ValidaXML(caminhoArquivoXML, caminhoXsdPadrao)
                    If erroValidacao <> "" Then
                        MsgBox(erroValidacao, MsgBoxStyle.Exclamation)
                        .lblTexto.Text = "Arquivo XML gerado com erros!"
                    Else
                        MsgBox("Arquivo XML gerado com sucesso!", MsgBoxStyle.Information)
                        .lblTexto.Text = "Arquivo XML gerado com sucesso!"
                    End If
                Else
                    MsgBox("Não foi possível validar o arquivo XML. O arquivo foi gerado, mas pode possuir erros em sua estrutura! Favor verificar o campo 'Caminho XSD Coletor' na tela de Parâmetros Audesp.",
                           MsgBoxStyle.Exclamation)
                    .lblTexto.Text = "Arquivo XML gerado, mas não validado!"
                End If

                ' Explorer opens the output folder whatever the validation result.
                Shell("explorer.exe """ & caminhoXML & """", AppWinStyle.MaximizedFocus)

            End With

        Catch ex As Exception

            MsgBox("Erro ao gerar o XML de Cadastro de Aposentados e Pensionistas:" & vbCrLf &
                   ex.Message, MsgBoxStyle.Critical)

        End Try

    End Sub

    ''' <summary>
    ''' Escapes the five XML special characters for element text. The ampersand is replaced first so
    ''' entities made by later replacements are not escaped again. A&lt;B gives A&amp;lt;B, whereas
    ''' replacing &amp; last would turn it into A&amp;amp;lt;B. Nothing or empty gives an empty
    ''' string.
    ''' </summary>
    Private Shared Function EscaparXML(valor As String) As String

        If String.IsNullOrEmpty(valor) Then
            Return String.Empty
        End If

        Return valor.Replace("&", "&amp;") _
                    .Replace("<", "&lt;") _
                    .Replace(">", "&gt;") _
                    .Replace("""", "&quot;") _
                    .Replace("'", "&apos;")

    End Function

    ''' <summary>
    ''' Keeps only the characters Char.IsDigit accepts, in their original order. Nothing, empty or
    ''' whitespace gives an empty string, which the export's CPF check treats as a missing CPF.
    ''' </summary>
    Private Shared Function SomenteNumeros(valor As String) As String

        If String.IsNullOrWhiteSpace(valor) Then
            Return String.Empty
        End If

        Return New String(valor.Where(Function(c) Char.IsDigit(c)).ToArray())

    End Function

    ''' <summary>
    ''' Stamps the exported rows in AFPAI07 with today's date. It returns True on success, or False
    ''' after showing the error.
    ''' </summary>
    Public Function Update(aposentadoList As List(Of AposentadoPensionista)) As Boolean

        Try

            Dim dataGerada As String = Now.ToString("yyyy-MM-dd")

            ' The rows are selected by company, year, month and movement types, once for each firm
            ' of the entries in the list, as LerBase read them with or without the firm filter.
            ' The date is stored as a yyyy-MM-dd string. A failure is shown and reported as False.
            banco.Execute("update AFPAI07 set AudespPensao = @DataGerada WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND ANO = @Ano AND MES = @Mes and Ativid = 0 and (TipMovto = 6 or TipMovto = 7 or TipMovto = 9 or TipMovto = 10 or TipMovto = 17 or TipMovto = 18 or TipMovto = 19 or TipMovto = 21 or TipMovto = 23 or TipMovto = 24) and (AudespPensao is null)",
                          aposentadoList.Select(Function(x) x.CodFirma).Distinct.Select(Function(firma) New With {.DataGerada = dataGerada, .CodEmp = CadSis.CodEmp, .CodFirma = firma, .Ano = CadSis.Ano, .Mes = CadSis.Mes}))

            Return True

        Catch ex As Exception
            MsgBox("Erro ao marcar os aposentados e pensionistas como gerados." + vbCrLf +
                   "Favor informar a MILELOR Sistemas." + vbCrLf + vbCrLf +
                   ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try

    End Function

End Class
