Imports Dapper
Imports System.IO
Imports System.Text
Imports System.Globalization


''' <summary>
''' Business class for the ordinary payroll payment: it loads employees for the selected month into
''' PagamentoFolhaOrdinaria rows, shows them in the main form's grid, and writes them to the payment
''' XML. LerBase builds the list from the database, ArrumaGrid displays it, and
''' PagamentoFolhaOrdinariaXML serialises a list. The connection comes from the inherited Connection
''' base. CodEmp, Ano, Mes, Movimento and the other period values are read from shared state set
''' outside these methods, and they must be set before any query runs.
''' </summary>
Public Class PagamentoFolhaOrdinariaBusiness
    Inherits Connection

#Region "[CARREGA GRID]"

    ''' <summary>
    ''' Rebinds MdiPrincipal.CSVGridView to the given list, sorted by Nome, and then configures
    ''' every column by field name. Each name used below must match a public property of
    ''' PagamentoFolhaOrdinaria. The grid generates its columns from those properties, so renaming a
    ''' property without changing the matching string here breaks the layout code. The list itself
    ''' is not changed, because the LINQ query binds a new sorted copy.
    ''' </summary>
    Public Shared Sub ArrumaGrid(ByVal folhaList As List(Of PagamentoFolhaOrdinaria))
        ' Clearing the old columns and detaching the old source comes first, so that assigning the
        ' new DataSource regenerates columns from the new list's properties instead of keeping the
        ' previous layout.
        MdiPrincipal.CSVGridView.Columns.Clear()
        MdiPrincipal.CSVGridControl.DataSource = Nothing
        MdiPrincipal.CSVGridControl.RefreshDataSource()
        MdiPrincipal.CSVGridView.RefreshData()
        ' Ordering here only affects display. The XML writer walks the list in whatever order the
        ' caller passes it.
        MdiPrincipal.CSVGridControl.DataSource = (From x In folhaList Order By x.Nome).ToList

        ' The narrow fixed "Image" column holds only an icon. It is locked against editing,
        ' grouping, moving, hiding, resizing, sorting and filtering, so it always stays as the
        ' first, 25-pixel-wide marker column.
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

        ' Key and code columns are hidden but kept in the grid: CodigoEntidadeFuncao,
        ' CodigoMunicipioFuncao, CODIGO, CodFirma, and below them CodigoTCE, Pensionista, Status
        ' and StatusDescricao. Their values still travel with each bound row, and the XML
        ' generation reads them from the list.
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeFuncao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeFuncao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeFuncao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeFuncao").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoEntidadeFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioFuncao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioFuncao").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioFuncao").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioFuncao").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioFuncao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoMunicipioFuncao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CODIGO").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CODIGO").Width = 100
        MdiPrincipal.CSVGridView.Columns("CODIGO").Visible = False
        MdiPrincipal.CSVGridView.Columns("CODIGO").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("CODIGO").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CODIGO").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodFirma").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodFirma").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodFirma").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodFirma").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("CodFirma").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodFirma").OptionsColumn.AllowMove = False

        ' Visible data columns are read-only and cannot be reordered, but the user may resize
        ' them. Their captions are the Portuguese labels the user sees, and only Caption and Width
        ' differ from one visible column to the next.
        MdiPrincipal.CSVGridView.Columns("CPF").Caption = "CPF"
        MdiPrincipal.CSVGridView.Columns("CPF").Width = 100
        MdiPrincipal.CSVGridView.Columns("CPF").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("CPF").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CPF").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Nome").Caption = "Nome"
        MdiPrincipal.CSVGridView.Columns("Nome").Width = 350
        MdiPrincipal.CSVGridView.Columns("Nome").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Nome").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Nome").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Apo").Caption = "Aposentado"
        MdiPrincipal.CSVGridView.Columns("Apo").Width = 100
        MdiPrincipal.CSVGridView.Columns("Apo").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Apo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Apo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CargoPolitico").Caption = "Cargos Políticos"
        MdiPrincipal.CSVGridView.Columns("CargoPolitico").Width = 100
        MdiPrincipal.CSVGridView.Columns("CargoPolitico").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("CargoPolitico").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CargoPolitico").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Funcao").Caption = "Função"
        MdiPrincipal.CSVGridView.Columns("Funcao").Width = 100
        MdiPrincipal.CSVGridView.Columns("Funcao").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Funcao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Funcao").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Caption = ""
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Width = 100
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").Visible = False
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CodigoTCE").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("TipoPagto").Caption = "Tipo Pagamento"
        MdiPrincipal.CSVGridView.Columns("TipoPagto").Width = 100
        MdiPrincipal.CSVGridView.Columns("TipoPagto").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("TipoPagto").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("TipoPagto").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Cargo").Caption = "Cargo"
        MdiPrincipal.CSVGridView.Columns("Cargo").Width = 100
        MdiPrincipal.CSVGridView.Columns("Cargo").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Cargo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Cargo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Vencimento").Caption = "Vencimento"
        MdiPrincipal.CSVGridView.Columns("Vencimento").Width = 100
        MdiPrincipal.CSVGridView.Columns("Vencimento").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Vencimento").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Vencimento").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Desconto").Caption = "Desconto"
        MdiPrincipal.CSVGridView.Columns("Desconto").Width = 100
        MdiPrincipal.CSVGridView.Columns("Desconto").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Desconto").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Desconto").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Liquido").Caption = "Líquido"
        MdiPrincipal.CSVGridView.Columns("Liquido").Width = 100
        MdiPrincipal.CSVGridView.Columns("Liquido").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Liquido").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Liquido").OptionsColumn.AllowMove = False

        ' ValorPagto and ValorPagtoOutra are strings that LerBase already formats with a dot as
        ' the decimal separator and no thousands separator. The grid therefore shows them as text
        ' rather than as formatted numbers.
        MdiPrincipal.CSVGridView.Columns("ValorPagto").Caption = "Valor Pago Conta Corrente"
        MdiPrincipal.CSVGridView.Columns("ValorPagto").Width = 150
        MdiPrincipal.CSVGridView.Columns("ValorPagto").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("ValorPagto").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("ValorPagto").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("ValorPagtoOutra").Caption = "Valor Pago Outras Formas"
        MdiPrincipal.CSVGridView.Columns("ValorPagtoOutra").Width = 150
        MdiPrincipal.CSVGridView.Columns("ValorPagtoOutra").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("ValorPagtoOutra").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("ValorPagtoOutra").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Tipo").Caption = "Tipo"
        MdiPrincipal.CSVGridView.Columns("Tipo").Width = 100
        MdiPrincipal.CSVGridView.Columns("Tipo").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Tipo").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Tipo").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Banco").Caption = "Banco"
        MdiPrincipal.CSVGridView.Columns("Banco").Width = 100
        MdiPrincipal.CSVGridView.Columns("Banco").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Banco").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Banco").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Agencia").Caption = "Agência"
        MdiPrincipal.CSVGridView.Columns("Agencia").Width = 100
        MdiPrincipal.CSVGridView.Columns("Agencia").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Agencia").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Agencia").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("CC").Caption = "Conta Corrente"
        MdiPrincipal.CSVGridView.Columns("CC").Width = 100
        MdiPrincipal.CSVGridView.Columns("CC").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("CC").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("CC").OptionsColumn.AllowMove = False

        ' Pensionista stays hidden because pensionistas are told apart only when the XML is
        ' generated. Status and StatusDescricao stay hidden because LerBase sets every row to
        ' Pendente.
        MdiPrincipal.CSVGridView.Columns("Pensionista").Caption = ""
        MdiPrincipal.CSVGridView.Columns("Pensionista").Width = 100
        MdiPrincipal.CSVGridView.Columns("Pensionista").Visible = False
        MdiPrincipal.CSVGridView.Columns("Pensionista").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Pensionista").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Pensionista").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("Status").Caption = ""
        MdiPrincipal.CSVGridView.Columns("Status").Width = 100
        MdiPrincipal.CSVGridView.Columns("Status").Visible = False
        MdiPrincipal.CSVGridView.Columns("Status").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("Status").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("Status").OptionsColumn.AllowMove = False

        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Caption = ""
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Width = 100
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").Visible = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").OptionsColumn.AllowSize = True
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").OptionsColumn.AllowEdit = False
        MdiPrincipal.CSVGridView.Columns("StatusDescricao").OptionsColumn.AllowMove = False


    End Sub

#End Region

#Region "[CARREGA LISTA]"
    ''' <summary>
    ''' Builds one PagamentoFolhaOrdinaria per eligible employee for the current period. The flags
    ''' choose which payroll tables are queried, and sql is an extra WHERE fragment passed to that
    ''' query. The method returns Nothing, after showing a message, on the first employee with a bad
    ''' CPF, an unflagged function or an unusable payment bank. Callers must treat Nothing as an
    ''' aborted load, not as an empty payroll. When calculoMensal is False no query branch matches,
    ''' and the result is an empty list.
    ''' </summary>
    Function LerBase(calculoMensal As Boolean, calculo13 As Boolean, calculoRescisorio As Boolean, sql As String) As List(Of PagamentoFolhaOrdinaria)
        Try
            Dim lista As New List(Of PagamentoFolhaOrdinaria)

            Dim entidade As String = ""
            Dim municipio As String = ""
            ' Default entity and municipality codes come from the Audesp settings. They are used
            ' only when an employee's own Entidade or Municipio is empty, and they stay empty
            ' strings if no settings row is found.
            Dim audesp = New FolhaSuplementarBusiness().VerificaAudesp()
            If audesp IsNot Nothing Then
                entidade = audesp.CadastroEntidade
                municipio = audesp.Codigo
            End If


            Dim fList As New List(Of Funcionario)
            ' Only the four combinations with calculoMensal True are handled, each with its own
            ' query. For example, mensal True, 13 True and rescisório False calls CalculoMensal13.
            ' If the chosen query fails, it returns Nothing, so the Count check below throws and
            ' the outer Catch returns Nothing.
            If calculoMensal = True And calculo13 = True And calculoRescisorio = True Then
                fList = CalculoMensal13Rescisorio(sql)
            ElseIf calculoMensal = True And calculoRescisorio = False And calculo13 = True Then
                fList = CalculoMensal13(sql)
            ElseIf calculoMensal = True And calculoRescisorio = True And calculo13 = False Then
                fList = CalculoMensalRescisorio(sql)
            ElseIf calculoMensal = True And calculoRescisorio = False And calculo13 = False Then
                fList = Me.CalculoMensal(sql)
            End If

            ' The progress bar maximum is the raw employee count. The bar advances at the proximo
            ' label for skipped employees as well, so it reaches exactly fList.Count at the end of
            ' the loop.
            If fList.Count > 0 Then
                MdiPrincipal.BarraCarregamento.Properties.Maximum = fList.Count
                MdiPrincipal.BarraCarregamento.EditValue = 0

                For Each item In fList
                    ' Each employee gets a fresh row. TIPMOVTO 10 marks a pensionista, and
                    ' TIPMOVTO 7, 9, 17, 18, 19 or 21 sets Apo to "S". Because 10 is not in the
                    ' Apo set, a pensionista is never Apo, so pensionistas always go through the
                    ' function checks further down.
                    Dim pfo As New PagamentoFolhaOrdinaria

                    'Pensionista
                    If item.TIPMOVTO = 10 Then
                        pfo.Pensionista = True
                    Else
                        pfo.Pensionista = False
                    End If

                    'APO
                    If item.TIPMOVTO = 7 Or item.TIPMOVTO = 9 Or item.TIPMOVTO = 17 Or item.TIPMOVTO = 18 Or item.TIPMOVTO = 19 Or item.TIPMOVTO = 21 Then
                        pfo.Apo = "S"
                    Else
                        pfo.Apo = "N"
                    End If

                    pfo.CodFirma = item.CodFirma
                    pfo.CODIGO = item.CODIGO
                    'Verifica se calcula com mensal, 13 ou rescisório
                    pfo.TipoPagto = 0

                    ' Employees with no earning or discount rows flagged GeraAudesp in the
                    ' selected tables are skipped before any validation. An employee with nothing
                    ' reportable therefore never triggers the CPF or bank messages below.
                    ' VerificaVerbas returns 1 on a database error, so such an employee is kept.
                    Dim verbas = VerificaVerbas(calculoMensal, calculo13, calculoRescisorio, item.CODIGO, item.CodFirma)
                    If verbas = 0 Then
                        GoTo proximo
                    End If

                    'Busca cargoTCE na tabela AFPAI06
                    If item.CodigoTCE <> "" Then
                        ' CodigoTCE is copied only when it is non-empty, so pfo.CodigoTCE stays at
                        ' its default otherwise. The XML writer later prefers this value over
                        ' Funcao when building the cargo code.
                        pfo.CodigoTCE = item.CodigoTCE
                    End If

                    'Funcao
                    If item.fxsal_fc_calc IsNot Nothing AndAlso item.fxsal_fc_calc = True Then
                        'Comissao
                        If item.CodigoTCE <> "" Then
                            ' In both branches a non-empty CodigoTCE wins. The fxsal_fc_calc flag
                            ' only decides the fallback: FuncaoComissao when the flag is True, or
                            ' CGFuncao when the flag is False or Nothing.
                            pfo.Funcao = item.CodigoTCE
                        Else
                            pfo.Funcao = item.FuncaoComissao
                        End If
                    Else
                        If item.CodigoTCE <> "" Then
                            pfo.Funcao = item.CodigoTCE
                        Else
                            pfo.Funcao = item.CGFuncao
                        End If
                    End If

                    Dim funGeraAudesp As Object

                    ' Pensionistas and Apo employees are dropped when their record has
                    ' NaoGeraAposentado = 1. Other movement types ignore that field.
                    If (pfo.Pensionista = True Or pfo.Apo = "S") And item.NaoGeraAposentado = 1 Then
                        GoTo proximo
                    End If

                    ' Employees flagged with PensaoJudicial "S" are never reported, whatever their
                    ' movement type.
                    If item.PensaoJudicial = "S" Then
                        GoTo proximo
                    End If

                    ' A CPF that is missing or not exactly 11 characters stops the whole load, not
                    ' just this employee. The check counts characters, so a formatted CPF such as
                    ' one with dots and a dash also fails here.
                    If item.CPF Is Nothing OrElse item.CPF.Length <> 11 Then
                        MsgBox("Favor verificar CPF do funcionário: " + item.CODIGO + " - " + item.Nome)
                        Return Nothing
                    End If


                    'Separar lista
                    If pfo.Apo = "S" Then
                        ' Apo employees skip the function lookup entirely and take the fixed
                        ' values at semCargoOuFuncao (CargoPolitico 2, Cargo "S").
                        GoTo semCargoOuFuncao
                    End If
                    ' Reads GeraAudesp, Descricao, Provimento and TipoCadastro again from AFPAI06
                    ' for this employee's function, as a late-bound row. The members below are
                    ' accessed by column name.
                    funGeraAudesp = VerificaFuncaoGeraAudesp(item)
                    ' A function whose GeraAudesp column is NULL means its configuration was never
                    ' filled in, so the load stops and names the function so the user can complete
                    ' it.
                    If funGeraAudesp.GeraAudesp Is Nothing Then
                        MsgBox("Função " + item.CGFuncao + " - " & funGeraAudesp.Descricao & " - " & "não informada se gera audesp.", vbInformation)
                        Return Nothing
                    End If

                    If Not pfo.Pensionista Then
                        'Não é pensionista :: Separar pelo cargo
                        If Not item.GERAAUDESP = 1 Then
                            ' Non-pensionistas are reported only when their function has
                            ' GERAAUDESP = 1. Pensionistas bypass this filter, so a pensionista is
                            ' kept even when the underlying function is not flagged.
                            GoTo proximo
                        End If
                    End If


                    ' Provimento "3" maps to CargoPolitico 1, and every other value, including an
                    ' empty one, maps to 2.
                    If funGeraAudesp.Provimento = "3" Then
                        pfo.CargoPolitico = 1
                    Else
                        pfo.CargoPolitico = 2
                    End If

                    ' TipoCadastro 2 sets Cargo to "S", and any other value sets "N". The GoTo
                    ' below then skips the fixed values used for Apo employees.
                    If funGeraAudesp.TipoCadastro = 2 Then
                        pfo.Cargo = "S"
                    Else
                        pfo.Cargo = "N"
                    End If
                    GoTo ajustado

' Reached only through the Apo jump above. The label and the ajustado label below let Apo
' employees and everyone else converge on the same banking and value code.
semCargoOuFuncao:

                    'Aposentados e Pensionistas
                    pfo.CargoPolitico = 2
                    pfo.Cargo = "S"

ajustado:

                    'Banco de pagamento
                    If item.BcoPagto Is Nothing Then
                        ' A missing payment bank stops the whole load, so the user must correct
                        ' the employee before any list is produced.
                        MsgBox("Corrigir banco de pagamento do funcionário: " + item.CODIGO + " - " + item.Nome + ".", vbInformation)
                        Return Nothing
                    Else
                        ' Looks the bank code up in afpai04 for the company. A missing row, a
                        ' non-numeric code or a negative code each stop the load with a message,
                        ' so only code 0 or a positive code reaches the assignment of pfo.Banco.
                        Dim bco = VerificaBanco(item.BcoPagto)
                        If bco IsNot Nothing Then
                            If Not IsNumeric(bco.COD_BANCO) Then
                                MsgBox("Favor corrigir o cadastro do Banco de pagamento do funcionario: " & item.CODIGO + " - " + item.Nome + " - " + "Selecionando o banco válido.", vbCritical)
                                Return Nothing
                            End If

                            pfo.Banco = item.BcoPagto
                            ' The comparison is numeric, so any bank code that converts to zero
                            ' gives TipoPagto 2, which the XML writes as payment without a bank
                            ' account. A positive code gives TipoPagto 1. For example, "001"
                            ' converts to 1 and is treated as a bank account payment.
                            If CInt(bco.COD_BANCO) = "000" Then
                                pfo.TipoPagto = 2
                            ElseIf bco.COD_BANCO > 0 Then
                                pfo.TipoPagto = 1
                            Else
                                MsgBox("Forma de pagamento não identificada, verifique banco de pagamento do funcionário: " + item.CODIGO + " - " + item.Nome, vbInformation)
                                Return Nothing
                            End If
                        Else
                            MsgBox("Forma de pagamento não identificada, verifique banco de pagamento do funcionário: " + item.CODIGO + " - " + item.Nome, vbInformation)
                            Return Nothing
                        End If

                    End If

                    ' Tipo is always 2 here. The XML writer pads it to "02" in the CPF Tipo
                    ' attribute.
                    pfo.Tipo = 2
                    pfo.CPF = item.CPF

                    pfo.Nome = item.Nome

                    ' The employee's own entity code takes priority. The Audesp default is
                    ' converted with CInt only on the fallback path.
                    If item.Entidade IsNot Nothing AndAlso item.Entidade <> "" Then
                        pfo.CodigoEntidadeFuncao = item.Entidade
                    Else
                        pfo.CodigoEntidadeFuncao = CInt(entidade)
                    End If

                    ' Same priority for the municipality: the employee's value first, then the
                    ' Audesp default read at the start.
                    If item.Municipio IsNot Nothing AndAlso item.Municipio <> "" Then
                        pfo.CodigoMunicipioFuncao = item.Municipio
                    Else
                        pfo.CodigoMunicipioFuncao = municipio
                    End If


                    pfo.Vencimento = Nothing
                    pfo.Desconto = Nothing
                    pfo.Liquido = Nothing

                    ' Each table flag is ANDed with the employee's own flag from the query, so
                    ' only the tables where this employee actually has rows are summed. Example: a
                    ' run with mensal and 13, for an employee found only in the 13th-salary table,
                    ' sums just that table.
                    Dim vencimento = GetVencimentos(calculoMensal And item.calculoMensal, calculo13 And item.calculo13, calculoRescisorio And item.calculoRescisorio, item.CODIGO, item.CodFirma)
                    If vencimento IsNot Nothing Then
                        pfo.Vencimento = vencimento
                    Else
                        pfo.Vencimento = Nothing
                    End If

                    Dim desconto = GetDescontos(calculoMensal And item.calculoMensal, calculo13 And item.calculo13, calculoRescisorio And item.calculoRescisorio, item.CODIGO, item.CodFirma)
                    If desconto IsNot Nothing Then
                        pfo.Desconto = desconto
                    Else
                        pfo.Desconto = Nothing
                    End If

                    ' Net pay is earnings minus discounts, and it is then rewritten as
                    ' invariant-style text. Example, with a culture that uses a dot for thousands
                    ' and a comma for decimals: 3500.50 − 1200.25 = 2300.25, formatted as
                    ' "2.300,25", then "2300,25", and finally "2300.25". The XML writer parses
                    ' this text back with InvariantCulture.
                    pfo.Liquido = pfo.Vencimento - pfo.Desconto
                    pfo.ValorPagto = Format(pfo.Liquido, "#,##0.00")
                    pfo.ValorPagto = Replace(pfo.ValorPagto, ".", "")
                    pfo.ValorPagto = Replace(pfo.ValorPagto, ",", ".")
                    pfo.ValorPagtoOutra = "0.00"

                    ' For payments without a bank account, the whole net amount moves to
                    ' ValorPagtoOutra and the account column becomes "0.00". Agencia and CC are
                    ' left unset, because the XML writes bank details only for TipoPagto 1.
                    If pfo.TipoPagto = 2 Then
                        pfo.ValorPagtoOutra = pfo.ValorPagto
                        pfo.ValorPagto = "0.00"
                    Else
                        ' Leading zeros and dashes are removed from the branch code. For example,
                        ' "0123-4" becomes "1234".
                        pfo.Agencia = item.Agencia.TrimStart("0"c).Replace("-", "")
                        ' Dots, dashes and spaces are removed from the account number. For
                        ' example, "12.345-6" becomes "123456".
                        pfo.CC = Trim(item.NroConta.ToString.Replace(".", "").Replace("-", ""))
                        pfo.CC = pfo.CC.Replace(" ", "")
                    End If

                    ' Every row starts as Pendente, and the enum name is stored as its description
                    ' text.
                    pfo.Status = EnumHelper.Status.Pendente
                    pfo.StatusDescricao = EnumHelper.Status.Pendente.ToString

                    lista.Add(pfo)

' Every skipped or completed employee passes here. DoEvents before and after the increment keeps
' the progress bar repainting during the long loop on the UI thread.
proximo:
                    Application.DoEvents()
                    MdiPrincipal.BarraCarregamento.EditValue += 1
                    Application.DoEvents()
                Next
            End If

            ' An empty list means the query returned no rows or every employee was skipped.
            ' Nothing means the load was aborted.
            Return lista
        Catch ex As Exception
            MsgBox("Erro ao carregar o pagamento da folha!" & vbCrLf & ex.Message, vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads employees with a row in any of the monthly (AFPAI12), 13th (AFPAI16) or termination
    ''' (AFPAI20) tables for the period. The result is ordered by name.
    ''' </summary>
    Function CalculoMensal13Rescisorio(sql As String)
        Try
            ' The FULL JOINs keep an employee found in any of the three tables, the ISNULL chains
            ' take each key from whichever table has the row, and the CASE columns record which
            ' tables did. Rows with ativid 1 are kept only when the dismissal year and two-digit
            ' month equal Ano followed by Mes padded to two digits. Each "codFirma" in sql is
            ' rewritten to "A7.codFirma". The Replace is case-sensitive, so the fragment must use
            ' exactly that spelling.
            Dim folha = banco.Query(Of Funcionario)("SELECT DISTINCT CASE WHEN A12.CHAPA IS NULL THEN 0 ELSE 1 END AS calculoMensal, CASE WHEN A16.CHAPA IS NULL THEN 0 ELSE 1 END AS calculo13, CASE WHEN A20.CHAPA IS NULL THEN 0 ELSE 1 END AS calculoRescisorio, A9.CODFIRMA, A9.CPF, a7.NroConta, a7.Agencia, A4.COD_BANCO AS BcoPagto, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A7.RegimeJuridico, A7.FuncaoComissao, A6.Descricao, A6.GERAAUDESP, A6.PROVIMENTO, A6.TIPOCADASTRO, A6.CodigoTCE FROM AFPAI12 A12 FULL JOIN AFPAI20 A20 ON A12.codemp = A20.codemp AND A12.Codfirma = A20.Codfirma AND A12.ano = A20.ano AND A12.mes = A20.mes AND A12.Chapa = A20.Chapa FULL JOIN AFPAI16 A16 ON A12.codemp = A16.codemp AND A12.Codfirma = A16.Codfirma AND A12.ano = A16.ano AND A12.mes = A16.mes AND A12.Chapa = A16.Chapa INNER JOIN AFPAI07 A7 ON ISNULL( ISNULL(A12.codemp, A16.CODEMP), A20.CODEMP ) = A7.codemp AND ISNULL( ISNULL(A12.codfirma, A16.CODFIRMA), A20.CODFIRMA ) = A7.codfirma AND ISNULL( ISNULL(A12.ano, A16.ANO), A20.ANO ) = A7.ano AND ISNULL( ISNULL(A12.mes, A16.MES), A20.MES ) = A7.mes AND ISNULL( ISNULL(A12.CHAPA, A16.CHAPA), A20.CHAPA ) = A7.chapa INNER JOIN AFPAI09 A9 ON A7.CODEMP = A9.CODEMP AND A7.CODFIRMA = A9.CODFIRMA AND A7.CHAPA = A9.CHAPA INNER JOIN AFPAI06 A6 ON A6.CODEMP = A7.CODEMP AND A6.CODFIRMA = A7.CODFIRMA AND A6.ANO = A7.ANO AND A6.MES = A7.MES AND A6.CODFUN = A7.CGFUNCAO INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) = " & Ano & Mes.ToString.PadLeft(2, "0") & " )) " _
                                & "WHERE A7.CODEMP = " & CodEmp & Replace(sql, "codFirma", "A7.codFirma") & " AND A7.ano = " & Ano & " AND A7.mes = " & Mes & " ORDER BY A9.nome").ToList
            Return folha

        Catch ex As Exception
            MsgBox("Erro ao consultar os funcionários!" & vbCrLf & ex.Message, vbCritical)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Same shape as the three-table query, but it uses only the monthly and 13th tables.
    ''' calculoRescisorio is fixed at 0, and results are ordered by chapa instead of name.
    ''' </summary>
    Function CalculoMensal13(sql As String)
        Try
            Dim folha = banco.Query(Of Funcionario)("SELECT DISTINCT CASE WHEN A12.CHAPA IS NULL THEN 0 ELSE 1 END AS calculoMensal, CASE WHEN A16.CHAPA IS NULL THEN 0 ELSE 1 END AS calculo13, 0 AS calculoRescisorio, A9.CODFIRMA, A9.CPF, a7.NroConta, a7.Agencia, A4.COD_BANCO AS BcoPagto, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A7.RegimeJuridico, A7.FuncaoComissao, A6.Descricao, A6.GERAAUDESP, A6.PROVIMENTO, A6.TIPOCADASTRO, A6.CodigoTCE FROM AFPAI12 A12 FULL JOIN AFPAI16 A16 ON A12.codemp = A16.codemp AND A12.Codfirma = A16.Codfirma AND A12.ano = A16.ano AND A12.mes = A16.mes AND A12.Chapa = A16.Chapa INNER JOIN AFPAI07 A7 ON ISNULL(A12.codemp, A16.CODEMP) = A7.codemp AND ISNULL(A12.codfirma, A16.CODFIRMA) = A7.codfirma AND ISNULL(A12.ano, A16.ANO) = A7.ano AND ISNULL(A12.mes, A16.MES) = A7.mes AND ISNULL(A12.CHAPA, A16.CHAPA) = A7.chapa INNER JOIN AFPAI09 A9 ON A7.CODEMP = A9.CODEMP AND A7.CODFIRMA = A9.CODFIRMA AND A7.CHAPA = A9.CHAPA INNER JOIN AFPAI06 A6 ON A6.CODEMP = A7.CODEMP AND A6.CODFIRMA = A7.CODFIRMA AND A6.ANO = A7.ANO AND A6.MES = A7.MES AND A6.CODFUN = A7.CGFUNCAO INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) = " & Ano & Mes.ToString.PadLeft(2, "0") & " )) " _
                                & "WHERE A7.CODEMP = " & CodEmp & Replace(sql, "codFirma", "A7.codFirma") & " AND A7.ano = " & Ano & " AND A7.mes = " & Mes & " ORDER BY A7.chapa").ToList

            Return folha

        Catch ex As Exception
            MsgBox("Erro ao consultar os funcionários!" & vbCrLf & ex.Message, vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Monthly plus termination tables only. calculo13 is fixed at 0 and results are ordered by
    ''' chapa. The same ativid and dismissal-month rule applies.
    ''' </summary>
    Function CalculoMensalRescisorio(sql As String)
        Try
            Dim folha = banco.Query(Of Funcionario)("SELECT DISTINCT CASE WHEN A12.CHAPA IS NULL THEN 0 ELSE 1 END AS calculoMensal, 0 AS calculo13, CASE WHEN A20.CHAPA IS NULL THEN 0 ELSE 1 END AS calculoRescisorio, A9.CODFIRMA, A9.CPF, a7.NroConta, a7.Agencia, A4.COD_BANCO AS BcoPagto, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A7.RegimeJuridico, A7.FuncaoComissao, A6.Descricao, A6.GERAAUDESP, A6.PROVIMENTO, A6.TIPOCADASTRO, A6.CodigoTCE FROM AFPAI12 A12 FULL JOIN AFPAI20 A20 ON A12.codemp = A20.codemp AND A12.Codfirma = A20.Codfirma AND A12.ano = A20.ano AND A12.mes = A20.mes AND A12.Chapa = A20.Chapa INNER JOIN AFPAI07 A7 ON ISNULL(A12.CODEMP, A20.CODEMP) = A7.codemp AND ISNULL(A12.CODFIRMA, A20.CODFIRMA) = A7.codfirma AND ISNULL(A12.ANO, A20.ANO) = A7.ano AND ISNULL(A12.MES, A20.MES) = A7.mes AND ISNULL(A12.chapa, A20.chapa) = A7.chapa INNER JOIN AFPAI09 A9 ON A7.CODEMP = A9.CODEMP AND A7.CODFIRMA = A9.CODFIRMA AND A7.CHAPA = A9.CHAPA INNER JOIN AFPAI06 A6 ON A6.CODEMP = A7.CODEMP AND A6.CODFIRMA = A7.CODFIRMA AND A6.ANO = A7.ANO AND A6.MES = A7.MES AND A6.CODFUN = A7.CGFUNCAO INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) =  " & Ano & Mes.ToString.PadLeft(2, "0") & " )) " _
                                & "WHERE A7.CODEMP = " & CodEmp & Replace(sql, "codFirma", "A7.codFirma") & " AND A7.ano = " & Ano & " AND A7.mes = " & Mes & " order by A7.chapa").ToList

            Return folha

        Catch ex As Exception
            MsgBox("Erro ao consultar os funcionários!" & vbCrLf & ex.Message, vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Monthly table only, with an INNER JOIN, so every returned employee has calculoMensal 1 and
    ''' the other two flags are 0. Results are ordered by name.
    ''' </summary>
    Function CalculoMensal(sql As String)
        Try
            Dim folha = banco.Query(Of Funcionario)("SELECT DISTINCT CASE WHEN A12.CHAPA IS NULL THEN 0 ELSE 1 END AS calculoMensal, 0 AS calculo13, 0 AS calculoRescisorio, A9.CODFIRMA, A9.CPF, A7.NroConta, A7.Agencia, " _
                                                                    & " A4.COD_BANCO AS BcoPagto, A9.NOME, A9.PensaoJudicial, A9.DTNASC, A7.TIPMOVTO, A7.NaoGeraAposentado, A7.Ativid, A7.CGFuncao, A7.chapa AS CODIGO, A7.fxsal_fc_calc, A7.CargoOrigem, A7.Entidade, A7.Municipio, A7.TetoConstitucional, A7.Processo, A7.RegimeJuridico, A7.FuncaoComissao, A6.Descricao, A6.GERAAUDESP, " _
                                                                    & "A6.PROVIMENTO, A6.TIPOCADASTRO, A6.CodigoTCE FROM AFPAI12 A12 INNER JOIN AFPAI07 A7 ON A12.codemp = A7.codemp AND A12.codfirma = A7.codfirma AND A12.ano = A7.ano AND A12.mes = A7.mes AND A12.CHAPA = A7.chapa INNER JOIN AFPAI09 A9 ON A7.CODEMP = A9.CODEMP AND A7.CODFIRMA = A9.CODFIRMA AND A7.CHAPA = A9.CHAPA INNER JOIN AFPAI06 A6 ON A6.CODEMP = A7.CODEMP AND A6.CODFIRMA = A7.CODFIRMA AND A6.ANO = A7.ANO AND A6.MES = A7.MES AND A6.CODFUN = A7.CGFUNCAO INNER JOIN AFPAI04 A4 ON A4.CODEMPRESA = A7.CODEMP AND A4.CODBANCO = A7.BCOPagto AND ( A7.ativid <> 1 OR ( A7.ativid = 1 AND CONVERT ( nvarchar (4), YEAR (A7.dtdemissao)) + RIGHT ( '00' + CONVERT ( nvarchar (2), MONTH (dtdemissao)), 2 ) = " & Ano & Mes.ToString.PadLeft(2, "0") & " )) " _
                                & "WHERE A7.CODEMP = " & CodEmp & Replace(sql, "codFirma", "A7.codFirma") & " AND A7.ano = " & Ano & " AND A7.mes = " & Mes & " ORDER BY A9.NOME").ToList
            Return folha

        Catch ex As Exception
            MsgBox("Erro ao consultar os funcionários!" & vbCrLf & ex.Message, vbCritical)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Counts this employee's payroll rows in the selected tables for the current movement whose
    ''' code in AFPAI03 has GeraAudesp = 1. It mirrors the table choice of LerBase. The count is 0
    ''' when no combination with calculoMensal True matches, and LerBase skips the employee on 0.
    ''' </summary>
    Function VerificaVerbas(calculoMensal As Boolean, calculo13 As Boolean, calculoRescisorio As Boolean, chapa As String, codigoFirma As String)
        Try
            Dim verbas As Integer

            ' Each branch joins the chosen tables the same way as the matching employee query. The
            ' code and movement columns are taken through the same ISNULL chains, so a row counts
            ' whichever table it comes from.
            If calculoMensal = True And calculo13 = True And calculoRescisorio = True Then
                Dim firma = "AND A3.codFirma = @codFirma"
                verbas = banco.Query(Of Integer)("SELECT COUNT(*) FROM AFPAI12 A12 FULL JOIN AFPAI20 A20 ON A12.codemp = A20.codemp AND A12.Codfirma = A20.Codfirma AND A12.ano = A20.ano AND A12.mes = A20.mes AND A12.Chapa = A20.Chapa FULL JOIN AFPAI16 A16 ON A12.codemp = A16.codemp AND A12.Codfirma = A16.Codfirma AND A12.ano = A16.ano AND A12.mes = A16.mes AND A12.Chapa = A16.Chapa INNER JOIN AFPAI03 A3 ON A3.codemp = ISNULL( ISNULL(A12.codemp, A16.CODEMP), A20.CODEMP ) AND A3.CodFirma = ISNULL( ISNULL(A12.codfirma, A16.CODFIRMA), A20.CODFIRMA ) AND A3.Ano = ISNULL( ISNULL(A12.ano, A16.ANO), A20.ANO ) AND A3.Mes = ISNULL( ISNULL(A12.mes, A16.MES), A20.MES ) AND A3.CodVendes = ISNULL( ISNULL( A12.CODVENDES, A16.CODVENDES ), A20.CODVENDES ) WHERE A3.codemp = " & CodEmp & firma & " AND A3.ano = " & Ano & " AND A3.mes = " & Mes & " AND ISNULL( ISNULL(A12.CHAPA, A16.CHAPA), A20.CHAPA ) = @chapa AND ISNULL( ISNULL(A12.MOVTO, A16.MOVTO), A20.MOVTO ) = " & Movimento & " AND A3.GeraAudesp = 1", New With {.codFirma = codigoFirma, .chapa = chapa}).SingleOrDefault()
            ElseIf calculoMensal = True And calculo13 = True And calculoRescisorio = False Then
                Dim firma = "AND A3.codFirma = @codFirma"
                verbas = banco.Query(Of Integer)("SELECT COUNT (*) FROM AFPAI12 A12 FULL JOIN AFPAI16 A16 ON A12.codemp = A16.codemp AND A12.Codfirma = A16.Codfirma AND A12.ano = A16.ano AND A12.mes = A16.mes AND A12.Chapa = A16.Chapa INNER JOIN AFPAI03 A3 ON A3.codemp = ISNULL(A12.codemp, A16.CODEMP) AND A3.CodFirma = ISNULL(A12.codfirma, A16.CODFIRMA) AND A3.Ano = ISNULL(A12.ano, A16.ANO) AND A3.Mes = ISNULL(A12.mes, A16.MES) AND A3.CodVendes = ISNULL( A12.CODVENDES, A16.CODVENDES ) WHERE A3.codemp = " & CodEmp & firma & " AND A3.ano = " & Ano & " AND A3.mes = " & Mes & " AND ISNULL(A12.CHAPA, A16.CHAPA) = @chapa AND ISNULL(A12.MOVTO, A16.MOVTO) = " & Movimento & " AND A3.GeraAudesp = 1", New With {.codFirma = codigoFirma, .chapa = chapa}).SingleOrDefault
            ElseIf calculoMensal = True And calculo13 = False And calculoRescisorio = True Then
                Dim firma = "AND A3.codFirma = @codFirma"
                verbas = banco.Query(Of Integer)("SELECT COUNT (*) FROM AFPAI12 A12 FULL JOIN AFPAI20 A20 ON A12.codemp = A20.codemp AND A12.Codfirma = A20.Codfirma AND A12.ano = A20.ano AND A12.mes = A20.mes AND A12.Chapa = A20.Chapa INNER JOIN AFPAI03 A3 ON A3.codemp = ISNULL(A12.codemp, A20.CODEMP) AND A3.CodFirma = ISNULL(A12.codfirma, A20.CODFIRMA) AND A3.Ano = ISNULL(A12.ano, A20.ANO) AND A3.Mes = ISNULL(A12.mes, A20.MES) AND A3.CodVendes = ISNULL( A12.CODVENDES, A20.CODVENDES ) WHERE A3.codemp = " & CodEmp & firma & " AND A3.ano = " & Ano & " AND A3.mes = " & Mes & " AND ISNULL(A12.CHAPA, A20.CHAPA) = @chapa AND ISNULL(A12.MOVTO, A20.MOVTO) = " & Movimento & " AND A3.GeraAudesp = 1", New With {.codFirma = codigoFirma, .chapa = chapa}).SingleOrDefault
            ElseIf calculoMensal = True And calculo13 = False And calculoRescisorio = False Then
                Dim firma = "AND A.codFirma = @codFirma"
                ' The monthly-only branch joins AFPAI12 to AFPAI03 directly, without FULL JOINs.
                verbas = banco.Query(Of Integer)("Select count(*) from AFPAI12 A inner join AFPAI03 B on B.codemp = A.codemp and B.CodFirma = A.Codfirma and B.Ano = A.Ano and B.Mes = A.mes and B.CodVendes = A.Codvendes where A.codemp = " & CodEmp & firma & " AND A.ano = " & Ano & " and A.mes = " & Mes & " and chapa = @chapa and movto = " & Movimento & " and B.GeraAudesp = 1", New With {.codFirma = codigoFirma, .chapa = chapa}).SingleOrDefault
            End If

            Return verbas

        Catch ex As Exception
            MsgBox("Erro ao verificar verbas!", vbCritical)
            ' A failed count returns 1 instead of 0, so the employee is not skipped and continues
            ' through validation.
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Returns the first AFPAI06 row for the employee's function in the current period as a
    ''' late-bound object. It returns Nothing when no row matches or the query throws, and no
    ''' message is shown.
    ''' </summary>
    Function VerificaFuncaoGeraAudesp(funcionario As Funcionario)
        Try

            Dim funcao = banco.Query("Select GeraAudesp, Descricao, Provimento, TipoCadastro from AFPAI06 where codemp = " & CodEmp & " and codfirma = @codFirma and ano = " & Ano & " and mes = " & Mes & " and Codfun = @codFun", New With {.codFirma = funcionario.CodFirma, .codFun = funcionario.CGFuncao}).FirstOrDefault
            Return funcao

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the afpai04 row whose COD_BANCO equals the given code for the company, or Nothing
    ''' when none exists or the query fails. In both cases LerBase reports an unidentified payment
    ''' form.
    ''' </summary>
    Function VerificaBanco(bancoPagamento As String)
        Try
            Dim banco_pagamento = banco.Query("Select COD_BANCO from afpai04 where CodEmpresa = " & CodEmp & " and COD_BANCO = @codBanco", New With {.codBanco = bancoPagamento}).FirstOrDefault
            Return banco_pagamento

        Catch ex As Exception
            MsgBox("Erro ao verificar banco!", vbCritical)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Adds up earnings (codes below 500 flagged GeraAudesp) from each selected table for this
    ''' employee and movement. Example: a monthly sum of 3000.00 plus a 13th sum of 1500.00 returns
    ''' 4500.00.
    ''' </summary>
    Function GetVencimentos(calculoMensal As Boolean, calculo13 As Boolean, calculoRescisorio As Boolean, chapa As String, codigoFirma As String)
        Try

            ' Starting at 0 makes an employee with no matching rows return 0 instead of Nothing.
            ' SUM over no rows comes back as NULL, so HasValue is False and nothing is added.
            Dim vencimento As Decimal? = 0
            If calculoMensal = True Then
                Dim firma = "AND A.codfirma = @codFirma"

                ' The code split is at 500: below 500 counts as earnings here, and 500 or above
                ' counts as discounts in GetDescontos. Moving the threshold in one method without
                ' the other would double-count or drop codes.
                Dim vencMensal = banco.Query(Of Decimal?)("Select sum(Valvendes) from AFPAI12 A inner join AFPAI03 B on B.codemp = A.codemp and B.CodFirma = A.Codfirma and B.Ano = A.Ano and B.Mes = A.mes and B.CodVendes = A.Codvendes where A.codemp = " & CodEmp & firma & " and A.ano = " & Ano & " and A.mes = " & Mes & " and chapa = @chapa and movto = " & Movimento & " and A.CODVENDES < 500 and B.GeraAudesp = 1", New With {.codFirma = codigoFirma, .chapa = chapa}).SingleOrDefault
                If vencMensal.HasValue Then
                    vencimento = vencimento + vencMensal
                End If
            End If

            If calculo13 = True Then
                Dim firma = "AND A.codfirma = @codFirma"

                Dim venc13 = banco.Query(Of Decimal?)("Select sum(Valvendes) from AFPAI16 A inner join AFPAI03 B on B.codemp = A.codemp and B.CodFirma = A.Codfirma and B.Ano = A.Ano and B.Mes = A.mes and B.CodVendes = A.Codvendes where A.codemp = " & CodEmp & firma & " and A.ano = " & Ano & " and A.mes = " & Mes & " and chapa = @chapa and movto = " & Movimento & " and A.CODVENDES < 500 and B.GeraAudesp = 1", New With {.codFirma = codigoFirma, .chapa = chapa}).SingleOrDefault
                If venc13.HasValue Then
                    vencimento = vencimento + venc13
                End If
            End If

            If calculoRescisorio = True Then
                Dim firma = "AND A.codfirma = @codFirma"

                Dim vencRes = banco.Query(Of Decimal?)("Select sum(Valvendes) from AFPAI20 A inner join AFPAI03 B on B.codemp = A.codemp and B.CodFirma = A.Codfirma and B.Ano = A.Ano and B.Mes = A.mes and B.CodVendes = A.Codvendes where A.codemp = " & CodEmp & firma & " and A.ano = " & Ano & " and A.mes = " & Mes & " and chapa = @chapa and movto = " & Movimento & " and A.CODVENDES < 500 and B.GeraAudesp = 1", New With {.codFirma = codigoFirma, .chapa = chapa}).SingleOrDefault
                If vencRes.HasValue Then
                    vencimento = vencimento + vencRes
                End If
            End If

            ' Returns a Decimal? boxed as Object. LerBase assigns it to pfo.Vencimento.
            Return vencimento
        Catch ex As Exception
            MsgBox("Erro ao carregar vencimentos. XML pode ser gerado com falhas!", vbExclamation)
            ' On a query error the message warns that the XML may be wrong, and Nothing is
            ' returned. LerBase then keeps Vencimento as Nothing instead of stopping.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Mirror of GetVencimentos for discounts: it sums codes 500 and above flagged GeraAudesp in
    ''' each selected table, starting from 0, and returns Nothing on error.
    ''' </summary>
    Function GetDescontos(calculoMensal As Boolean, calculo13 As Boolean, calculoRescisorio As Boolean, chapa As String, codigoFirma As String)
        Try
            Dim desconto = New Decimal?(0)


            If calculoMensal = True Then
                Dim firma = "AND A.codfirma = @codFirma"

                ' Same join and filters as the earnings query. Only the CODVENDES comparison
                ' differs.
                Dim descMensal = banco.Query(Of Decimal?)("Select sum(Valvendes) from AFPAI12 A inner join AFPAI03 B on B.codemp = A.codemp and B.CodFirma = A.Codfirma and B.Ano = A.Ano and B.Mes = A.mes and B.CodVendes = A.Codvendes where A.codemp = " & CodEmp & firma & " and A.ano = " & Ano & " and A.mes = " & Mes & " and chapa = @chapa and movto = " & Movimento & " and A.CODVENDES >= 500 and B.GeraAudesp = 1", New With {.codFirma = codigoFirma, .chapa = chapa}).SingleOrDefault
                If descMensal.HasValue Then
                    desconto = desconto + descMensal
                End If
            End If

            If calculo13 = True Then
                Dim firma = "AND A.codfirma = @codFirma"

                Dim desc13 = banco.Query(Of Decimal?)("Select sum(Valvendes) from AFPAI16 A inner join AFPAI03 B on B.codemp = A.codemp and B.CodFirma = A.Codfirma and B.Ano = A.Ano and B.Mes = A.mes and B.CodVendes = A.Codvendes where A.codemp = " & CodEmp & firma & " and A.ano = " & Ano & " and A.mes = " & Mes & " and chapa = @chapa and movto = " & Movimento & " and A.CODVENDES >= 500 and B.GeraAudesp = 1", New With {.codFirma = codigoFirma, .chapa = chapa}).SingleOrDefault
                If desc13.HasValue Then
                    desconto = desconto + desc13
                End If
            End If

            If calculoRescisorio = True Then
                Dim firma = "AND A.codfirma = @codFirma"

                Dim descRes = banco.Query(Of Decimal?)("Select sum(Valvendes) from AFPAI20 A inner join AFPAI03 B on B.codemp = A.codemp and B.CodFirma = A.Codfirma and B.Ano = A.Ano and B.Mes = A.mes and B.CodVendes = A.Codvendes where A.codemp = " & CodEmp & firma & " and A.ano = " & Ano & " and A.mes = " & Mes & " and chapa = @chapa and movto = " & Movimento & " and A.CODVENDES >= 500 and B.GeraAudesp = 1", New With {.codFirma = codigoFirma, .chapa = chapa}).SingleOrDefault
                If descRes.HasValue Then
                    desconto = desconto + descRes
                End If
            End If

            Return desconto
        Catch ex As Exception
            MsgBox("Erro ao carregar descontos. XML pode ser gerado com falhas!", vbExclamation)
            Return Nothing
        End Try
    End Function

#End Region

#Region "[GERAR XML]"
    ''' <summary>
    ''' Validates the list and the payment date, writes all agents and then all pensionistas to an
    ''' ISO-8859-1 XML file, validates it against the local XSD when present, and opens the output
    ''' folder. Any validation failure exits before the file is written, so an aborted run leaves no
    ''' new file.
    ''' </summary>
    Shared Sub PagamentoFolhaOrdinariaXML(pagamentoFolhaOrdinariaList As List(Of PagamentoFolhaOrdinaria), dataPagamento As String)

        Try
            ' Validações antes de criar/escrever o arquivo
            If pagamentoFolhaOrdinariaList Is Nothing Then
                MsgBox("A lista de pagamentos da Folha Ordinária não foi informada.", vbExclamation)
                Exit Sub
            End If

            If pagamentoFolhaOrdinariaList.Count = 0 Then
                MsgBox("Não existem pagamentos da Folha Ordinária para gerar o XML.", vbInformation)
                Exit Sub
            End If

            Dim dataPagamentoConvertida As DateTime

            ' TryParse uses the current culture. The parsed date supplies only AnoPagamento and
            ' MesPagamento.
            If String.IsNullOrWhiteSpace(dataPagamento) OrElse
               Not DateTime.TryParse(dataPagamento, dataPagamentoConvertida) Then

                MsgBox("A data de pagamento informada é inválida." & vbCrLf &
                       "Data informada: " & Convert.ToString(dataPagamento),
                       vbExclamation)

                Exit Sub

            End If

            ' Null entries are dropped from both groups. Non-pensionista rows, including Apo rows,
            ' go to the agent section.
            Dim agentesPublicos As List(Of PagamentoFolhaOrdinaria) =
                pagamentoFolhaOrdinariaList.Where(Function(x) x IsNot Nothing AndAlso Not x.Pensionista).ToList()

            Dim pensionistas As List(Of PagamentoFolhaOrdinaria) =
                pagamentoFolhaOrdinariaList.Where(Function(x) x IsNot Nothing AndAlso x.Pensionista).ToList()

            ' At least one agent is required. With pensionistas only, or an empty list after
            ' filtering, the method exits with a message and writes no file.
            If agentesPublicos.Count = 0 Then
                If pensionistas.Count > 0 Then
                    MsgBox("O XML possui pensionistas, mas não possui nenhum agente público." & vbCrLf & vbCrLf &
                        "Conforme o XSD do Pagamento da Folha Ordinária, é obrigatório existir pelo menos um agente público antes dos pensionistas.",
                        vbExclamation)
                Else
                    MsgBox("Não existem agentes públicos para gerar o XML de pagamento.",
                        vbInformation)
                End If

                Exit Sub
            End If

            Dim sb As New StringBuilder
            ' The file name combines the month name in the current culture, Ano and today's date
            ' as ddMMyyyy. Running it again on the same day for the same period overwrites the
            ' earlier file.
            Dim xml As String = "PagamentoFolhaOrdinariaXML-" & MonthName(Mes, False) & Ano & "-" & Today.ToString("ddMMyyyy") & ".xml"
            ' The output folder is built from CaminhoB, NomeEntidade and Ano.
            ' CadSis.VerificaCaminho is called with it before the file path is combined.
            Dim caminhoXml As String = CaminhoB & "\Audesp\" & NomeEntidade & "\PagamentoFolhaOrdinaria\" & Ano & "\"
            CadSis.VerificaCaminho(caminhoXml)
            Dim arquivoXML As String = Path.Combine(caminhoXml, xml)

            With MdiPrincipal
                .lblTexto.Text = "Gerando XML do Pagamento da Folha Ordinária..."
                .BarraCarregamento.EditValue = 0
                ' The progress maximum covers both groups, because each written agent and
                ' pensionista advances the bar by one.
                .BarraCarregamento.Properties.Maximum = agentesPublicos.Count + pensionistas.Count
            End With

            ' =========================
            ' CABEÇALHO DO XML
            ' =========================

            sb.AppendLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")
            ' The declared ISO-8859-1 encoding must match the StreamWriter encoding used below.
            ' Otherwise accented text such as "Ordinária" would be read with the wrong bytes.
            sb.AppendLine("<pfo:PagamentoFolhaOrdinariaAgentePublico")
            sb.AppendLine("xmlns:gen=""http://www.tce.sp.gov.br/audesp/xml/generico""")
            sb.AppendLine("xmlns:ap=""http://www.tce.sp.gov.br/audesp/xml/atospessoal""")
            sb.AppendLine("xmlns:aux=""http://www.tce.sp.gov.br/audesp/xml/auxiliar""")
            sb.AppendLine("xmlns:pfo=""http://www.tce.sp.gov.br/audesp/xml/remuneracao""")
            sb.AppendLine("xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""")
            ' The schema file name includes Ano. The same name is used later to find the local XSD
            ' for validation.
            sb.AppendLine("xsi:schemaLocation=""http://www.tce.sp.gov.br/audesp/xml/remuneracao ../folhaordinaria/AUDESP_PAGAMENTO_FOLHA_ORDINARIA_AGENTE_PUBLICO_" & Ano & "_A.XSD"">")

            ' =========================
            ' DESCRITOR
            ' =========================

            sb.AppendLine("    <pfo:Descritor>")
            sb.AppendLine("        <gen:AnoExercicio>" & Ano & "</gen:AnoExercicio>")
            sb.AppendLine("        <gen:TipoDocumento>Pagamento de Folha Ordinária</gen:TipoDocumento>")
            ' The descriptor uses the global CodEntidade and CodMunicipio, not the per-row lotação
            ' codes, and escapes them like every other text value.
            sb.AppendLine("        <gen:Entidade>" & EscaparXML(Convert.ToString(CodEntidade)) & "</gen:Entidade>")
            sb.AppendLine("        <gen:Municipio>" & EscaparXML(Convert.ToString(CodMunicipio)) & "</gen:Municipio>")
            sb.AppendLine("        <gen:DataCriacaoXML>" & Now.ToString("yyyy-MM-dd") & "</gen:DataCriacaoXML>")
            sb.AppendLine("        <gen:MesExercicio>" & Mes.ToString.PadLeft(2, "0") & "</gen:MesExercicio>")
            sb.AppendLine("    </pfo:Descritor>")

            ' Payment year and month come from the user-supplied date. The exercise year and month
            ' come from Ano and Mes. The two months may differ.
            sb.AppendLine("    <pfo:AnoPagamento>" & dataPagamentoConvertida.Year & "</pfo:AnoPagamento>")
            sb.AppendLine("    <pfo:MesPagamento>" & dataPagamentoConvertida.Month.ToString.PadLeft(2, "0") & "</pfo:MesPagamento>")

            ' =========================
            ' AGENTES PÚBLICOS
            ' =========================

            For Each item In agentesPublicos
                ' Only digits are kept, so a CPF typed with dots and a dash still gives its 11
                ' digits. The matrícula is used as the agent's key in messages and in the XML.
                Dim cpfAgentePublico As String = SomenteNumeros(Convert.ToString(item.CPF))
                Dim matriculaAgentePublico As String = Convert.ToString(item.CODIGO).Trim

                If String.IsNullOrWhiteSpace(cpfAgentePublico) Then
                    MsgBox("Existe um agente público sem CPF informado." & vbCrLf &
                        "Matrícula: " & matriculaAgentePublico,
                        vbExclamation)

                    Exit Sub
                End If

                ' Any agent failing a check stops the whole generation. Nothing is written,
                ' because the file is saved only after both loops finish.
                If cpfAgentePublico.Length <> 11 Then
                    MsgBox("CPF inválido para o agente público." & vbCrLf &
                        "Matrícula: " & matriculaAgentePublico & vbCrLf &
                        "CPF: " & cpfAgentePublico,
                        vbExclamation)

                    Exit Sub
                End If

                If String.IsNullOrWhiteSpace(matriculaAgentePublico) Then
                    MsgBox("A matrícula do agente público não foi informada." & vbCrLf &
                        "CPF: " & cpfAgentePublico,
                        vbExclamation)

                    Exit Sub
                End If

                ' Convert.ToString turns a Nothing code into an empty string, so a missing lotação
                ' is caught by the blank checks instead of throwing.
                Dim municipioLotacao As String = Convert.ToString(item.CodigoMunicipioFuncao).Trim
                Dim entidadeLotacao As String = Convert.ToString(item.CodigoEntidadeFuncao).Trim

                If String.IsNullOrWhiteSpace(municipioLotacao) Then
                    MsgBox("O município de lotação do agente público não foi informado." & vbCrLf &
                        "Matrícula: " & matriculaAgentePublico & vbCrLf &
                        "CPF: " & cpfAgentePublico,
                        vbExclamation)

                    Exit Sub
                End If

                If String.IsNullOrWhiteSpace(entidadeLotacao) Then
                    MsgBox("A entidade de lotação do agente público não foi informada." & vbCrLf &
                        "Matrícula: " & matriculaAgentePublico & vbCrLf &
                        "CPF: " & cpfAgentePublico,
                        vbExclamation)

                    Exit Sub
                End If

                ' The cargo code starts from Funcao and is replaced by CodigoTCE when that is
                ' filled in. The company and GeraFirma rules below then adjust it. The suffix uses
                ' the global CodFirma, not the row's CodFirma.
                Dim codigoCargo As String = item.Funcao
                Dim codigoTce As String = item.CodigoTCE

                If Not String.IsNullOrWhiteSpace(codigoTce) Then
                    codigoCargo = codigoTce
                End If

                ' Example: CodEmp 15 with GeraFirma 1 and TCE code "85" gives "85-2". No firm
                ' suffix is added on this path.
                If GeraFirma = 1 AndAlso CodEmp = 15 AndAlso codigoTce = "85" Then

                    codigoCargo = codigoCargo & "-2"

                ElseIf GeraFirma = 1 AndAlso CodEmp = 115 AndAlso
                       ({"0014", "0015"}.Contains(codigoCargo) OrElse codigoCargo = "17") Then

                    ' For CodEmp 115 with GeraFirma 1, the codes "0014", "0015" and "17" are
                    ' written unchanged, without the firm suffix.
                    codigoCargo = codigoCargo

                Else

                    ' Without a TCE code, CodEmp 16 pads to four digits. Example: Funcao "7",
                    ' CodEmp 16, GeraFirma 1 and CodFirma 3 give "0007-3".
                    If String.IsNullOrWhiteSpace(codigoTce) Then

                        If CodEmp = 16 Then
                            codigoCargo = codigoCargo.PadLeft(4, "0")
                        End If

                        If GeraFirma = 1 Then
                            codigoCargo = codigoCargo & "-" & CodFirma
                        End If

                    Else

                        ' With a TCE code, codigoCargo already equals it, so the CodEmp 16
                        ' assignment does not change the value. Only the firm suffix is added when
                        ' GeraFirma is 1.
                        If CodEmp = 16 Then
                            codigoCargo = codigoTce
                        End If

                        If GeraFirma = 1 Then
                            codigoCargo = codigoCargo & "-" & CodFirma
                        End If

                    End If

                End If

                ' A cargo code that is still blank after all the rules stops generation, because
                ' the agent element requires it.
                If String.IsNullOrWhiteSpace(codigoCargo) Then
                    MsgBox("O código do cargo do agente público não foi informado." & vbCrLf &
                        "Matrícula: " & matriculaAgentePublico & vbCrLf &
                        "CPF: " & cpfAgentePublico,
                        vbExclamation)

                    Exit Sub
                End If

                ' LerBase sets 1 for a bank account and 2 for other forms. A zero or negative
                ' value means the row never got a payment type, so generation stops.
                Dim formaPagamentoAgente As Integer = Convert.ToInt32(item.TipoPagto)

                If formaPagamentoAgente <= 0 Then
                    MsgBox("A forma de pagamento do agente público é inválida." & vbCrLf &
                        "Matrícula: " & matriculaAgentePublico & vbCrLf &
                        "CPF: " & cpfAgentePublico,
                        vbExclamation)

                    Exit Sub
                End If

                ' The amounts are parsed with InvariantCulture because LerBase stored them with a
                ' dot as the decimal separator. A comma-formatted string would be read differently
                ' or fail and end in the Catch.
                Dim valorPagoContaCorrenteAgente As Decimal = Convert.ToDecimal(item.ValorPagto, CultureInfo.InvariantCulture)
                Dim valorPagoOutrasFormasAgente As Decimal = Convert.ToDecimal(item.ValorPagtoOutra, CultureInfo.InvariantCulture)

                If valorPagoContaCorrenteAgente < 0 Then
                    MsgBox("O valor pago em conta corrente não pode ser negativo." & vbCrLf &
                        "Matrícula: " & matriculaAgentePublico & vbCrLf &
                        "CPF: " & cpfAgentePublico,
                        vbExclamation)

                    Exit Sub
                End If

                If valorPagoOutrasFormasAgente < 0 Then
                    MsgBox("O valor pago por outras formas não pode ser negativo." & vbCrLf &
                        "Matrícula: " & matriculaAgentePublico & vbCrLf &
                        "CPF: " & cpfAgentePublico,
                        vbExclamation)

                    Exit Sub
                End If

                sb.AppendLine("    <pfo:IdentificacaoAgentePublico>")
                ' Tipo is padded to two digits, so 2 is written as "02".
                sb.AppendLine("        <pfo:CPF Tipo=""" & item.Tipo.ToString.PadLeft(2, "0") & """>")
                sb.AppendLine("            <gen:Numero>" & cpfAgentePublico & "</gen:Numero>")
                sb.AppendLine("        </pfo:CPF>")
                sb.AppendLine("        <pfo:MunicipioLotacao>" & EscaparXML(municipioLotacao) & "</pfo:MunicipioLotacao>")
                sb.AppendLine("        <pfo:EntidadeLotacao>" & EscaparXML(entidadeLotacao) & "</pfo:EntidadeLotacao>")
                sb.AppendLine("        <pfo:CodigoCargo>" & EscaparXML(codigoCargo) & "</pfo:CodigoCargo>")
                sb.AppendLine("        <pfo:Matricula>" & EscaparXML(matriculaAgentePublico) & "</pfo:Matricula>")
                sb.AppendLine("        <pfo:formaPagamento>" & formaPagamentoAgente & "</pfo:formaPagamento>")

                ' Bank, agency and account are required and written only for payment form 1. For
                ' form 2 these elements are omitted and the amount is in valorPagoOutrasFormas.
                If formaPagamentoAgente = 1 Then
                    Dim bancoAgente As String = Convert.ToString(item.Banco).Trim
                    Dim agenciaAgente As String = Convert.ToString(item.Agencia).Trim
                    Dim contaCorrenteAgente As String = Convert.ToString(item.CC).Trim

                    If String.IsNullOrWhiteSpace(bancoAgente) Then
                        MsgBox("O banco do agente público não foi informado." & vbCrLf &
                            "Matrícula: " & matriculaAgentePublico & vbCrLf &
                            "CPF: " & cpfAgentePublico,
                            vbExclamation)

                        Exit Sub
                    End If

                    If String.IsNullOrWhiteSpace(agenciaAgente) Then
                        MsgBox("A agência bancária do agente público não foi informada." & vbCrLf &
                            "Matrícula: " & matriculaAgentePublico & vbCrLf &
                            "CPF: " & cpfAgentePublico,
                            vbExclamation)

                        Exit Sub
                    End If

                    If String.IsNullOrWhiteSpace(contaCorrenteAgente) Then
                        MsgBox("A conta corrente do agente público não foi informada." & vbCrLf &
                            "Matrícula: " & matriculaAgentePublico & vbCrLf &
                            "CPF: " & cpfAgentePublico,
                            vbExclamation)

                        Exit Sub
                    End If

                    sb.AppendLine("    <pfo:numeroBanco>" & EscaparXML(bancoAgente) & "</pfo:numeroBanco>")
                    sb.AppendLine("    <pfo:agencia>" & EscaparXML(agenciaAgente) & "</pfo:agencia>")
                    sb.AppendLine("    <pfo:ContaCorrente>" & EscaparXML(contaCorrenteAgente) & "</pfo:ContaCorrente>")
                End If

                ' Both value elements are always written. One of them is 0.00 depending on the
                ' payment form chosen in LerBase.
                sb.AppendLine("        <pfo:Valores>")
                sb.AppendLine("            <pfo:valorPagoContaCorrente>" & FormatarDecimalXML(valorPagoContaCorrenteAgente) & "</pfo:valorPagoContaCorrente>")
                sb.AppendLine("            <pfo:valorPagoOutrasFormas>" & FormatarDecimalXML(valorPagoOutrasFormasAgente) & "</pfo:valorPagoOutrasFormas>")
                sb.AppendLine("        </pfo:Valores>")
                sb.AppendLine("    </pfo:IdentificacaoAgentePublico>")

                With MdiPrincipal
                    ' EditValue is converted before incrementing, and DoEvents lets the bar
                    ' repaint inside this UI-thread loop.
                    .BarraCarregamento.EditValue = CInt(.BarraCarregamento.EditValue) + 1
                    Application.DoEvents()
                End With
            Next

            ' =========================
            ' PENSIONISTAS
            ' =========================

            For Each item In pensionistas
                ' Pensionistas are checked like agents, except that the matrícula is neither
                ' required nor written. It appears only in the first two messages.
                Dim cpfPensionista As String = SomenteNumeros(Convert.ToString(item.CPF))
                Dim matriculaPensionista As String = Convert.ToString(item.CODIGO).Trim

                If String.IsNullOrWhiteSpace(cpfPensionista) Then
                    MsgBox("Existe um pensionista sem CPF informado." & vbCrLf &
                        "Matrícula: " & matriculaPensionista,
                        vbExclamation)

                    Exit Sub
                End If

                If cpfPensionista.Length <> 11 Then
                    MsgBox("CPF inválido para o pensionista." & vbCrLf &
                        "Matrícula: " & matriculaPensionista & vbCrLf &
                        "CPF: " & cpfPensionista,
                        vbExclamation)

                    Exit Sub
                End If

                ' For pensionistas, the row's lotação codes are written as the lotação of the
                ' linked agent, in the ...AgentePublico elements below.
                Dim municipioLotacaoAgente As String = Convert.ToString(item.CodigoMunicipioFuncao).Trim
                Dim entidadeLotacaoAgente As String = Convert.ToString(item.CodigoEntidadeFuncao).Trim

                If String.IsNullOrWhiteSpace(municipioLotacaoAgente) Then
                    MsgBox("O município de lotação do agente público vinculado ao pensionista não foi informado." & vbCrLf &
                        "CPF: " & cpfPensionista,
                        vbExclamation)

                    Exit Sub
                End If

                If String.IsNullOrWhiteSpace(entidadeLotacaoAgente) Then
                    MsgBox("A entidade de lotação do agente público vinculado ao pensionista não foi informada." & vbCrLf &
                        "CPF: " & cpfPensionista,
                        vbExclamation)

                    Exit Sub
                End If

                Dim formaPagamentoPensionista As Integer = Convert.ToInt32(item.TipoPagto)

                If formaPagamentoPensionista <= 0 Then
                    MsgBox("A forma de pagamento do pensionista é inválida." & vbCrLf &
                        "CPF: " & cpfPensionista,
                        vbExclamation)

                    Exit Sub
                End If

                Dim valorPagoContaCorrentePensionista As Decimal = Convert.ToDecimal(item.ValorPagto, CultureInfo.InvariantCulture)
                Dim valorPagoOutrasFormasPensionista As Decimal = Convert.ToDecimal(item.ValorPagtoOutra, CultureInfo.InvariantCulture)

                If valorPagoContaCorrentePensionista < 0 Then
                    MsgBox("O valor pago em conta corrente do pensionista não pode ser negativo." & vbCrLf &
                        "CPF: " & cpfPensionista,
                        vbExclamation)

                    Exit Sub
                End If

                If valorPagoOutrasFormasPensionista < 0 Then
                    MsgBox("O valor pago por outras formas do pensionista não pode ser negativo." & vbCrLf &
                        "CPF: " & cpfPensionista,
                        vbExclamation)

                    Exit Sub
                End If

                ' The pensionista element carries no cargo code or matrícula, unlike the agent
                ' element. Everything else follows the same order and rules.
                sb.AppendLine("    <pfo:IdentificacaoPensionista>")
                sb.AppendLine("        <pfo:CPF Tipo=""" & item.Tipo.ToString.PadLeft(2, "0") & """>")
                sb.AppendLine("            <gen:Numero>" & cpfPensionista & "</gen:Numero>")
                sb.AppendLine("        </pfo:CPF>")
                sb.AppendLine("        <pfo:MunicipioLotacaoAgentePublico>" & EscaparXML(municipioLotacaoAgente) & "</pfo:MunicipioLotacaoAgentePublico>")
                sb.AppendLine("        <pfo:EntidadeLotacaoAgentePublico>" & EscaparXML(entidadeLotacaoAgente) & "</pfo:EntidadeLotacaoAgentePublico>")
                sb.AppendLine("        <pfo:formaPagamento>" & formaPagamentoPensionista & "</pfo:formaPagamento>")

                If formaPagamentoPensionista = 1 Then
                    Dim bancoPensionista As String = Convert.ToString(item.Banco).Trim
                    Dim agenciaPensionista As String = Convert.ToString(item.Agencia).Trim
                    Dim contaCorrentePensionista As String = Convert.ToString(item.CC).Trim

                    If String.IsNullOrWhiteSpace(bancoPensionista) Then
                        MsgBox("O banco do pensionista não foi informado." & vbCrLf &
                            "CPF: " & cpfPensionista,
                            vbExclamation)

                        Exit Sub
                    End If

                    If String.IsNullOrWhiteSpace(agenciaPensionista) Then
                        MsgBox("A agência bancária do pensionista não foi informada." & vbCrLf &
                            "CPF: " & cpfPensionista,
                            vbExclamation)

                        Exit Sub
                    End If

                    If String.IsNullOrWhiteSpace(contaCorrentePensionista) Then
                        MsgBox("A conta corrente do pensionista não foi informada." & vbCrLf &
                            "CPF: " & cpfPensionista,
                            vbExclamation)

                        Exit Sub
                    End If

                    sb.AppendLine("    <pfo:numeroBanco>" & EscaparXML(bancoPensionista) & "</pfo:numeroBanco>")
                    sb.AppendLine("    <pfo:agencia>" & EscaparXML(agenciaPensionista) & "</pfo:agencia>")
                    sb.AppendLine("    <pfo:ContaCorrente>" & EscaparXML(contaCorrentePensionista) & "</pfo:ContaCorrente>")
                End If

                sb.AppendLine("        <pfo:Valores>")
                sb.AppendLine("            <pfo:valorPagoContaCorrente>" & FormatarDecimalXML(valorPagoContaCorrentePensionista) & "</pfo:valorPagoContaCorrente>")
                sb.AppendLine("            <pfo:valorPagoOutrasFormas>" & FormatarDecimalXML(valorPagoOutrasFormasPensionista) & "</pfo:valorPagoOutrasFormas>")
                sb.AppendLine("        </pfo:Valores>")
                sb.AppendLine("    </pfo:IdentificacaoPensionista>")

                With MdiPrincipal
                    .BarraCarregamento.EditValue = CInt(.BarraCarregamento.EditValue) + 1
                    Application.DoEvents()
                End With
            Next

            ' =========================
            ' RODAPÉ DO XML
            ' =========================

            sb.AppendLine("</pfo:PagamentoFolhaOrdinariaAgentePublico>")

            ' =========================
            ' GRAVAÇÃO DO ARQUIVO XML
            ' =========================

            Using sw As New StreamWriter(arquivoXML, False, System.Text.Encoding.GetEncoding("ISO-8859-1"))
                ' The file is written only after every row passed validation. False overwrites any
                ' existing file with the same name.
                sw.Write(sb.ToString())
            End Using

            ' =========================
            ' VALIDAÇÃO DO ARQUIVO XML
            ' =========================

            Dim caminhoXSD As String =
                "C:\Users\" & Environment.UserName &
                "\.coletor\cfg\Parametros\xsd\folhaordinaria\" &
                "AUDESP_PAGAMENTO_FOLHA_ORDINARIA_AGENTE_PUBLICO_" & Ano & "_A.XSD"

            ' Validation runs only when the XSD for this Ano exists in the user's profile folder.
            ' Otherwise the user is told the file was not validated, but it is kept.
            If File.Exists(caminhoXSD) Then
                ' ValidaXML returns an empty string when the file matches the schema. Any other
                ' text is shown as the error, and the file stays on disk either way.
                Dim erroValidacao As String = CadSis.ValidaXML(arquivoXML, caminhoXSD)

                If erroValidacao <> "" Then
                    MsgBox(erroValidacao, vbExclamation)
                    MdiPrincipal.lblTexto.Text = "Arquivo XML gerado com erros!"
                Else
                    MsgBox("Arquivo XML gerado com sucesso!", vbInformation)
                    MdiPrincipal.lblTexto.Text = "Arquivo XML gerado com sucesso!"
                End If
            Else
                MsgBox("Não foi possível validar o arquivo XML. O arquivo foi gerado, mas pode possuir erros em sua estrutura!" & vbCrLf &
                    "Favor verificar o caminho dos arquivos XSD do Coletor AUDESP.",
                    vbExclamation)

                MdiPrincipal.lblTexto.Text = "Arquivo XML gerado, mas não validado!"
            End If

            ' Abre a pasta do arquivo gerado
            Shell("explorer.exe " & """" & caminhoXml & """", AppWinStyle.MaximizedFocus)

        Catch ex As Exception
            ' Errors from any step above end here, such as folder creation, writing the file or
            ' parsing an amount. If the failure happened after the write, the file may already
            ' exist.
            MsgBox("Erro ao gerar o XML do Pagamento da Folha Ordinária." & vbCrLf & vbCrLf &
                ex.Message,
                vbCritical)

        End Try

    End Sub
    ''' <summary>
    ''' Always uses a dot and two decimals with no thousands separator. For example, 2300.5 becomes
    ''' "2300.50".
    ''' </summary>
    Private Shared Function FormatarDecimalXML(valor As Decimal) As String
        Return valor.ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Escapes the five XML special characters so names and codes cannot break the markup. Null or
    ''' empty input gives an empty string.
    ''' </summary>
    Private Shared Function EscaparXML(valor As String) As String
        If String.IsNullOrEmpty(valor) Then Return String.Empty

        ' The ampersand is replaced first so that the entities added by the later replacements are
        ' not escaped again. For example, "A&B<C" becomes "A&amp;B&lt;C".
        Return valor.Replace("&", "&amp;") _
                .Replace("<", "&lt;") _
                .Replace(">", "&gt;") _
                .Replace("""", "&quot;") _
                .Replace("'", "&apos;")
    End Function

    ''' <summary>
    ''' Keeps only digit characters, for example for CPFs typed with punctuation. Null or
    ''' whitespace-only input returns an empty string, which the callers reject as a missing CPF.
    ''' </summary>
    Private Shared Function SomenteNumeros(valor As String) As String
        If String.IsNullOrWhiteSpace(valor) Then Return String.Empty

        ' Char.IsDigit also accepts Unicode decimal digits from other scripts, not only 0 to 9.
        Return New String(valor.Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function
#End Region

End Class
