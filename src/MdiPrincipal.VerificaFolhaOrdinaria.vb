' Validates one payroll run and turns each accepted person into a FolhaOrdinaria row for the grid
' on this form. The pair of month/termination checkboxes picks which family of
' FolhaOrdinariaBusiness methods supplies the people, the amounts and the pay items, and every
' later lookup in a row follows that same pair. Staff rows and pensioner or retiree rows are built
' in two separate loops and kept in separate lists, then merged into the FolhaGrid field and
' marked pending. Both loops move the BarraCarregamento progress bar and call Application.DoEvents
' so the form keeps repainting during the run. Active staff with no department record are gathered
' into a Stimulsoft report, and showing that report ends the run with no result.
Imports GeraXML.FolhaOrdinaria
Imports System.Xml

Imports System.Xml.Serialization
Imports Dapper
Imports Stimulsoft.Report

Partial Public Class MdiPrincipal
    Inherits Form


#Region "Métodos"

    ''' <summary>
    ''' Builds the grid rows for the chosen payroll type from two queries, staff first and then
    ''' pensioners and retirees, and validates each row. It returns the list only when every row
    ''' passes and no department history is missing. A validation failure, a shown history report or
    ''' any exception all end the run with a message and return Nothing.
    ''' </summary>
    Function VerificaFolhaOrdinaria(ByVal sql As String) As List(Of FolhaOrdinaria)
        ' The labels Proximo and ProximoPensionista sit inside this Try, but FolhaErro sits after
        ' End Try. A validation jump therefore leaves the block completely and skips the grid
        ' update and the report at the end.
        Try
            ' Declared once outside both loops, so it carries over from one record to the next.
            ' Each staff record sets it at the cargo selection, and each pensioner record sets it
            ' in its own loop, before any message reads it.
            Dim CodigoCargoFuncao As String = ""
            ' Fallback entity and municipality codes for rows whose own pair is blank. Both stay
            ' "" when VerificaAudesp returns Nothing, and the fallback then writes empty strings
            ' into those rows.
            Dim Entidade As String = ""
            Dim Municipio As String = ""
            ' Collects active staff for whom VerificaLotacao found no department record. Adding a
            ' person here does not stop their row from being built; the list is only acted on
            ' after both loops finish.
            Dim ListaLotacaoHistorico As New List(Of FolhaOrdinaria)
            ' Scratch object that is filled and added to ListaLotacaoHistorico, then replaced by a
            ' new instance. Without the replacement, every entry in the list would be the same
            ' object and would show only the last person added.
            Dim LotacaoHistorico As New FolhaOrdinaria
            ' Staff rows and pensioner rows are kept apart so the merge at the end can put all
            ' staff rows before all pensioner rows.
            Dim FolhaVerificada As New List(Of FolhaOrdinaria)
            Dim FolhaPensionista As New List(Of FolhaOrdinaria)
            ' Starts as an empty instance that is passed to the first query call. It is then
            ' reused as the loop variable of both For Each loops below, so after the staff loop it
            ' holds the last staff record read.
            Dim Funcionario As New Funcionario
            Dim RetornoFuncionario As New List(Of Funcionario)
            ' Entity data is read once per run, not once per person, because every row that needs
            ' the fallback uses the same pair.
            Dim ConsultaAudesp = New FolhaOrdinariaBusiness().VerificaAudesp

            If ConsultaAudesp IsNot Nothing Then
                Entidade = ConsultaAudesp.CadastroEntidade
                Municipio = ConsultaAudesp.Codigo
            End If

            ' Three checkbox cases pick the query: both boxes, month only, or termination only. If
            ' neither box is checked, no branch runs and RetornoFuncionario stays the empty list
            ' created above, so the staff loop is skipped.
            If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then 'Mensal e Rescisão
                RetornoFuncionario = New FolhaOrdinariaBusiness().CalculoMensalRescisorio(Funcionario, sql)
            ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then ' Mensal
                RetornoFuncionario = New FolhaOrdinariaBusiness().CalculoMensal(Funcionario, sql)
            ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then ' Rescisório
                RetornoFuncionario = New FolhaOrdinariaBusiness().CalculoRescisorio(Funcionario, sql)
            End If

            ' The progress bar is reset and its maximum is set to the record count. Every record,
            ' whether skipped or accepted, adds one at the Proximo label, so the bar ends full
            ' when the loop completes.
            If RetornoFuncionario.Count > 0 Then ' validação de registros de Funcionários
                BarraCarregamento.EditValue = 0
                BarraCarregamento.Properties.Maximum = RetornoFuncionario.Count
                ' This For Each assigns to the Funcionario variable declared above rather than a
                ' new loop variable, so its last value is still there when the pensioner query
                ' runs.
                For Each Funcionario In RetornoFuncionario ' inicio Laço FOR
                    Dim FolhaOrdinaria As New FolhaOrdinaria
                    ' Movement types 7, 9, 17, 18, 19 and 21 mark a retiree. For example, TIPMOVTO
                    ' 9 gives Apo "S" and the row takes the retiree branches below, while TIPMOVTO
                    ' 20 gives "N" and later sets Estagiario to 1.
                    If Funcionario.TIPMOVTO = 7 Or Funcionario.TIPMOVTO = 9 Or Funcionario.TIPMOVTO = 17 Or Funcionario.TIPMOVTO = 18 Or Funcionario.TIPMOVTO = 19 Or Funcionario.TIPMOVTO = 21 Then
                        FolhaOrdinaria.Apo = "S"
                    Else
                        FolhaOrdinaria.Apo = "N"
                    End If

                    ' For Ativid "3", the record goes on only when VerificaAfastamento returns a
                    ' result. A Nothing result skips the person without any message.
                    If Funcionario.Ativid = "3" Then 'Verifica se o Funcionario está afastado
                        Dim Afastamento = New FolhaOrdinariaBusiness().VerificaAfastamento(Funcionario)
                        If Afastamento Is Nothing Then
                            GoTo Proximo
                        End If
                    End If

                    ' Ativid is copied here and copied again just before the row is added, so both
                    ' writes give the same value.
                    FolhaOrdinaria.Ativid = Funcionario.Ativid

                    ' DoEvents lets the form repaint and handle its messages between the steps of
                    ' one record, which can each run a database query.
                    Application.DoEvents()

                    ' A record flagged NaoGeraAposentado = 1 is skipped silently and still counts
                    ' on the progress bar.
                    If Funcionario.NaoGeraAposentado = 1 Then 'aqui é apenas para sair
                        GoTo Proximo

                    Else
                        Application.DoEvents()
                        ' A missing current function stops the whole run. This check also ensures
                        ' that CGFuncao has a value when it is converted with CInt for
                        ' VerificaLotacao further down.
                        If IsNothing(Funcionario.CGFuncao) Then
                            MsgBox($"Funcionário(a) " & Funcionario.CODIGO & " não possui função atual!", vbCritical + vbOKOnly)
                            GoTo FolhaErro
                        End If

                        FolhaOrdinaria.CodFirma = Funcionario.CodFirma

                        ' CodigoTCE is copied only when it is not blank, so a blank value leaves
                        ' the row's field at its default.
                        If Not Funcionario.CodigoTCE = "" Then
                            FolhaOrdinaria.CodigoTCE = Funcionario.CodigoTCE
                        End If
                        ' Picks the code reported as the cargo. CodigoTCE wins whenever it is
                        ' filled in. When it is blank, fxsal_fc_calc = True picks FuncaoComissao
                        ' and any other value picks CGFuncao. For example, CodigoTCE "" with
                        ' fxsal_fc_calc True gives FuncaoComissao.
                        If (Not IsNothing(Funcionario.fxsal_fc_calc) AndAlso Funcionario.fxsal_fc_calc = True) Or IsNothing(Funcionario.CGFuncao) Then
                            If Not Funcionario.CodigoTCE = "" Then
                                CodigoCargoFuncao = Funcionario.CodigoTCE
                            Else
                                CodigoCargoFuncao = Funcionario.FuncaoComissao
                            End If
                        Else
                            If Not Funcionario.CodigoTCE = "" Then
                                CodigoCargoFuncao = Funcionario.CodigoTCE
                            Else
                                CodigoCargoFuncao = Funcionario.CGFuncao
                            End If

                        End If
                        FolhaOrdinaria.Funcao = CodigoCargoFuncao
                        Application.DoEvents()
                        Application.DoEvents()
                        ' A blank code becomes the fixed text "SemInformacaoDeCargo". For active
                        ' staff, the department lookup below may replace it again.
                        If FolhaOrdinaria.Funcao = "" Then
                            FolhaOrdinaria.Funcao = "SemInformacaoDeCargo"
                        End If
                        Application.DoEvents()
                        ' Only an uppercase "S" skips the record here. The pensioner loop accepts
                        ' "s" as well.
                        If Funcionario.PensaoJudicial = "S" Then
                            GoTo Proximo
                        Else
                            FolhaOrdinaria.PensaoJudicial = Funcionario.PensaoJudicial
                        End If
                        Application.DoEvents()
                        ' A CPF must be exactly 11 characters long. Len of Nothing is 0 in Visual
                        ' Basic, so a missing CPF fails the length test instead of throwing.
                        If IsNothing(Funcionario.CPF) Or Not Len(Funcionario.CPF) = 11 Then
                            MsgBox("Favor verificar CPF do funcionário: " & Funcionario.CODIGO & " - " & Funcionario.Nome)
                            GoTo FolhaErro
                        End If
                        Application.DoEvents()
                        ' Active staff must have a registered function. A function that is not
                        ' found stops the run.
                        If Not FolhaOrdinaria.Apo = "S" Then ' Ativo
                            Dim Funcao = New FolhaOrdinariaBusiness().VerificaFuncao(Funcionario)
                            Application.DoEvents()
                            If Funcao Is Nothing Then
                                MsgBox($"Função " & CodigoCargoFuncao & $" esta sendo usada para o funcionário: " & Funcionario.CODIGO & " e não foi encontrada no cadastro de função.", vbInformation + vbOKOnly)
                                GoTo FolhaErro

                            Else
                                ' GERAAUDESP must be filled in. Its value is copied into Situacao,
                                ' and only the value 1 keeps the person in the file; any other
                                ' value skips the person silently.
                                If IsNothing(Funcionario.GERAAUDESP) Then
                                    MsgBox($"Função " & CodigoCargoFuncao & " - " & Funcionario.Descricao & $" - não informada se gera audesp.", vbInformation + vbOKOnly)
                                    GoTo FolhaErro
                                End If

                                ' This Situacao value stays on the row when the Lotacao lookup
                                ' further down returns Nothing.
                                FolhaOrdinaria.Situacao = Funcionario.GERAAUDESP
                                If Funcionario.GERAAUDESP = 1 Then
                                Else
                                    GoTo Proximo
                                End If
                            End If

                            ' This description is replaced by the last pay item's description if
                            ' the row has any pay items.
                            FolhaOrdinaria.Descricao = Funcao.DESCRICAO

                        Else
                            ' Retiree defaults. CargoPolitico is overwritten just below from
                            ' PROVIMENTO, and Cargo is overwritten when TIPOCADASTRO is 2 or is
                            ' anything other than 1.
                            FolhaOrdinaria.CargoPolitico = 2
                            FolhaOrdinaria.Cargo = "S"
                            ' Retirees still need a registered function, but unlike active staff
                            ' they have no GERAAUDESP check.
                            Dim Funcao = New FolhaOrdinariaBusiness().VerificaFuncao(Funcionario) ' aposentado
                            If Funcao Is Nothing Then
                                MsgBox($"Função " & CodigoCargoFuncao & $" esta sendo usada para o funcionário: " & Funcionario.CODIGO & " e não foi encontrada no cadastro de função.", vbInformation + vbOKOnly)
                                GoTo FolhaErro
                            Else
                                FolhaOrdinaria.Descricao = Funcao.DESCRICAO

                            End If
                        End If

                        ' PROVIMENTO "3" gives CargoPolitico 1 and every other value gives 2. This
                        ' replaces the value set in the retiree branch.
                        If Funcionario.PROVIMENTO = "3" Then
                            FolhaOrdinaria.CargoPolitico = 1
                        Else
                            FolhaOrdinaria.CargoPolitico = 2
                        End If

                        ' TIPOCADASTRO 1 sets TipoCadastroFuncao and leaves Cargo as it was, which
                        ' is "S" for retirees. A value of 2 gives Cargo "S", and any other value
                        ' gives "N".
                        If Funcionario.TIPOCADASTRO = 1 Then
                            FolhaOrdinaria.TipoCadastroFuncao = "S"
                        ElseIf Funcionario.TIPOCADASTRO = 2 Then
                            FolhaOrdinaria.Cargo = "S"
                        Else
                            FolhaOrdinaria.Cargo = "N"
                        End If

                        ' TIPMOVTO 20 gives Estagiario 1 and every other movement gives 2.
                        If Funcionario.TIPMOVTO = 20 Then
                            FolhaOrdinaria.Estagiario = 1
                        Else
                            FolhaOrdinaria.Estagiario = 2
                        End If
                        Application.DoEvents()
                        Application.DoEvents()
                        ' Tipo is 2 in every path of this loop; it is assigned again in both
                        ' branches below.
                        FolhaOrdinaria.Tipo = 2

                        FolhaOrdinaria.CPF = Funcionario.CPF
                        FolhaOrdinaria.Nome = Funcionario.Nome
                        Application.DoEvents()
                        ' Codes are copied only when present, so a missing one leaves the row's
                        ' default for the blank test that follows.
                        If Not IsNothing(Funcionario.Entidade) Then
                            FolhaOrdinaria.CodigoEntidadeFuncao = Funcionario.Entidade
                        End If
                        Application.DoEvents()
                        If Not IsNothing(Funcionario.Municipio) Then
                            FolhaOrdinaria.CodigoMunicipioFuncao = Funcionario.Municipio
                        End If
                        Application.DoEvents()
                        ' If either code is blank, both are replaced by the Audesp pair, so a
                        ' half-filled pair is swapped out as a whole. For example, Entidade filled
                        ' in and Municipio blank gives both codes from VerificaAudesp.
                        If FolhaOrdinaria.CodigoEntidadeFuncao = "" Or FolhaOrdinaria.CodigoMunicipioFuncao = "" Then
                            FolhaOrdinaria.CodigoEntidadeFuncao = Entidade
                            FolhaOrdinaria.CodigoMunicipioFuncao = Municipio
                        End If

                        Dim FuncaoGoverno As String = ""

                        Application.DoEvents()
                        If Not FolhaOrdinaria.Apo = "S" Then 'Ativo
                            ' The department lookup uses the query text and the current function
                            ' converted to an integer. The CGFuncao check earlier ensures there is
                            ' a value to convert.
                            Dim Lotacao = New FolhaOrdinariaBusiness().VerificaLotacao(Funcionario, CInt(Funcionario.CGFuncao), sql)
                            If Lotacao IsNot Nothing Then 'Validação
                                ' A department record found without a government function stops
                                ' the run.
                                If Lotacao.FUNCAOGOVERNO Is Nothing Then
                                    MsgBox("Favor preencher a Função Governo no cadastro de lotação do Funcionário: " & Funcionario.CODIGO & " - " & Funcionario.Nome)
                                    GoTo FolhaErro
                                End If

                                FolhaOrdinaria.FuncaoGoverno = Lotacao.FUNCAOGOVERNO
                                ' CodigoTCE again wins over the department's FUNCAO. When it is
                                ' blank, the department's code replaces the cargo code chosen
                                ' earlier.
                                If Not Funcionario.CodigoTCE = "" Then
                                    FolhaOrdinaria.Funcao = Funcionario.CodigoTCE
                                Else
                                    FolhaOrdinaria.Funcao = Lotacao.FUNCAO
                                End If


                            Else
                                ' No department record: the person is added to the history list
                                ' for the report at the end, and the row itself continues to be
                                ' built.
                                LotacaoHistorico.Codigo = CInt(Funcionario.CODIGO)
                                LotacaoHistorico.Nome = Funcionario.Nome
                                LotacaoHistorico.Funcao = CodigoCargoFuncao
                                LotacaoHistorico.Descricao = Funcionario.Descricao
                                ListaLotacaoHistorico.Add(LotacaoHistorico)
                                LotacaoHistorico = New FolhaOrdinaria
                            End If

                        Else
                            ' Retirees get government function 0 here, but the retiree branch
                            ' below sets it to 9 before the row is stored.
                            FolhaOrdinaria.FuncaoGoverno = 0 '"Aposentado"

                        End If

                        Application.DoEvents()
                        ' CInt throws if RegimeJuridico is not numeric, and the Catch then ends
                        ' the run.
                        FolhaOrdinaria.RegimeJuridico = CInt(Funcionario.RegimeJuridico)
                        Application.DoEvents()
                        If Not FolhaOrdinaria.Apo = "S" Then ' Ativo
                            ' For active staff, the current department record supplies Situacao.
                            ' When this lookup returns Nothing, Situacao keeps the GERAAUDESP
                            ' value set earlier.
                            Dim LotacaoAtual = New FolhaOrdinariaBusiness().Lotacao(Funcionario)

                            If Not LotacaoAtual Is Nothing Then
                                FolhaOrdinaria.Situacao = LotacaoAtual.SITUACAO
                            End If
                            FolhaOrdinaria.Tipo = 2

                        Else
                            ' Retirees always get Situacao 2, Tipo 2 and government function 9.
                            FolhaOrdinaria.Situacao = 2
                            FolhaOrdinaria.Tipo = 2
                            FolhaOrdinaria.FuncaoGoverno = 9 'Desconhecida
                        End If

                        ' A Situacao that evaluates as False, such as a zero SITUACAO read from
                        ' the current department, stops the run with a missing-history message.
                        If FolhaOrdinaria.Situacao = False Then
                            MsgBox("Não foi encontrada Historico de lotação para Chapa: " & Funcionario.CODIGO & " no Cargo: " & CodigoCargoFuncao & ".", vbCritical + vbOKOnly)
                            GoTo FolhaErro
                        End If

                        Application.DoEvents()
                        ' TetoConstitucional 1 maps to 1 and any other value, including none, maps
                        ' to 2.
                        FolhaOrdinaria.AcimaTeto = IIf(Funcionario.TetoConstitucional = 1, 1, 2)


                        ' A missing process number becomes an empty string.
                        FolhaOrdinaria.ProcessoJudicial = IIf(Not IsNothing(Funcionario.Processo), Funcionario.Processo, "")



                        ' Amounts come from the method family that matches the same checkbox pair
                        ' used for the staff query. The pair is read again for each row.
                        If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then 'Mensal e Rescisão
                            FolhaOrdinaria.Vencimento = New FolhaOrdinariaBusiness().CalculoMensalRescisorioVencimento(Funcionario)
                        ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then ' Mensal
                            FolhaOrdinaria.Vencimento = New FolhaOrdinariaBusiness().CalculoMensalVencimento(Funcionario)
                        ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then 'Rescisório
                            FolhaOrdinaria.Vencimento = New FolhaOrdinariaBusiness().CalculoRescisorioVencimento(Funcionario)
                        End If

                        Application.DoEvents()
                        If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then 'Mensal e Rescisão
                            FolhaOrdinaria.Desconto = New FolhaOrdinariaBusiness().CalculoMensalRescisorioDesconto(Funcionario)
                        ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then ' Mensal
                            FolhaOrdinaria.Desconto = New FolhaOrdinariaBusiness().CalculoMensalDesconto(Funcionario)
                        ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then 'Rescisório
                            FolhaOrdinaria.Desconto = New FolhaOrdinariaBusiness().CalculoRescisorioDesconto(Funcionario)
                        End If
                        ' Only a row with both amounts at zero is skipped. A row with Vencimento 0
                        ' and Desconto 50 is kept, with Liquido -50.
                        If FolhaOrdinaria.Vencimento = 0 And FolhaOrdinaria.Desconto = 0 Then
                            GoTo Proximo
                        End If
                        ' For example, Vencimento 3000 and Desconto 450 give Liquido 2550.
                        FolhaOrdinaria.Liquido = FolhaOrdinaria.Vencimento - FolhaOrdinaria.Desconto

                        Application.DoEvents()
                        If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then 'Mensal e Rescisão
                            FolhaOrdinaria.VerbaList = New FolhaOrdinariaBusiness().VerificaVerbaMensalRescisorio(Funcionario)
                        ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then ' Mensal
                            FolhaOrdinaria.VerbaList = New FolhaOrdinariaBusiness().VerificaVerbaMensal(Funcionario)
                        ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then 'Rescisório
                            FolhaOrdinaria.VerbaList = New FolhaOrdinariaBusiness().VerificaVerbaRescisorio(Funcionario)
                        End If
                        ' Sorting by item code means the first failing item reported is the lowest
                        ' code. It also means the row's TipoVerba, Valor and Descricao end up
                        ' holding the highest-code item.
                        FolhaOrdinaria.VerbaList = FolhaOrdinaria.VerbaList.OrderBy(Function(x) x.Codigo).ToList
                        ' Each pay item must pass every check. The first item that fails ends the
                        ' whole run, not just this person's row.
                        For Each verba In FolhaOrdinaria.VerbaList 'Validar toda lista para que seja enviado o arquivo
                            If verba.ExisteItem = True Or verba.ExisteItem = False Then
                                ' An item with no TipoVerba at all stops the run.
                                If IsNothing(verba.TipoVerba) Then
                                    MsgBox($"Item " & verba.Codigo & " - " & verba.Descricao & " falta preencher Tipo de Verba.", vbInformation + vbOKOnly)
                                    GoTo FolhaErro
                                Else
                                    ' The first digit of TipoVerba must match the item's code
                                    ' range: codes below 500 need a type starting with 1, and
                                    ' codes from 500 up need a type starting with 2. For example,
                                    ' code 120 with type 107 passes, while code 520 with type 107
                                    ' fails.
                                    If verba.Codigo < 500 And Not Mid(verba.TipoVerba, 1, 1) = 1 Then
                                        MsgBox("Tipo de Verba inválido. Item: " & verba.Codigo & " - " & verba.Descricao, vbInformation + vbOKOnly)
                                        GoTo FolhaErro
                                    End If
                                    If verba.Codigo >= 500 And Not Mid(verba.TipoVerba, 1, 1) = 2 Then
                                        MsgBox("Tipo de Verba inválido. Item: " & verba.Codigo & " - " & verba.Descricao, vbInformation + vbOKOnly)
                                        GoTo FolhaErro
                                    End If
                                End If
                            Else
                                MsgBox($"Item " & verba.Codigo & " não cadastrado!", vbCritical + vbOKOnly)
                                GoTo FolhaErro

                            End If
                            ' The overtime, vacation and leave checks below apply only once the
                            ' current date reaches 1 July 2020.
                            If Date.Compare(Now, New Date(2020, 7, 1)) >= 0 Then
                                ' Overtime is checked both ways: type 107 requires classification
                                ' 42, and classification 42 requires type 107.
                                If verba.TipoVerba = 107 Then ' Hora extra TCE-SP 
                                    If Not verba.CODTAB = 42 Then
                                        MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verba.TipoVerba & " - " & verba.Descricao & ", a Classificação dever ser = 42 - Hora Extra." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                        GoTo FolhaErro
                                    End If
                                ElseIf verba.CODTAB = 42 Then
                                    If Not verba.TipoVerba = 107 Then
                                        MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verba.CODTAB & " - " & verba.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 107 - Hora Extra." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                        GoTo FolhaErro
                                    End If
                                End If
                                If verba.TipoVerba = 107 Then
                                    ' The hours are formatted to two decimals and any comma is
                                    ' replaced with a dot. This makes the comparison with "0.00"
                                    ' work under a culture that uses a comma as the decimal
                                    ' separator.
                                    Dim Hora = dbPrincipal.FormatDecimal(verba.Horas, 2).ToString.Replace(",", ".")
                                    If Hora = "0.00" Then
                                        MsgBox("Quantidade de Horas do funcionário: " & Funcionario.CODIGO & " - " & Funcionario.Nome & ", do item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", vbInformation + vbOKOnly)
                                        GoTo FolhaErro
                                    End If
                                End If

                                ' For holidays, type 123 accepts classifications 31, 32, 35, 36,
                                ' 76 and 88. The reverse check just below covers 31, 32, 36, 76
                                ' and 88, so classification 35 is not required to use type 123.
                                If verba.TipoVerba = 123 Then '- Ferias TCE-SP
                                    If Not verba.CODTAB = 31 And Not verba.CODTAB = 32 And Not verba.CODTAB = 35 And Not verba.CODTAB = 36 And Not verba.CODTAB = 76 And Not verba.CODTAB = 88 Then
                                        MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verba.TipoVerba & " - " & verba.Descricao & ", a Classificação dever ser referente a Férias. (Ex.: 31,32,35,36,76 ou 88)" & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                        GoTo FolhaErro
                                    End If
                                ElseIf verba.CODTAB = 31 Or verba.CODTAB = 32 Or verba.CODTAB = 36 Or verba.CODTAB = 76 Or verba.CODTAB = 88 Then
                                    If Not verba.TipoVerba = 123 Then
                                        MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verba.CODTAB & " - " & verba.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 123 - Férias." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                        GoTo FolhaErro
                                    End If
                                End If
                                If verba.TipoVerba = 123 Then
                                    ' CInt rounds to the nearest even integer on a .5, so 0.4 and
                                    ' 0.5 both give 0 and the item is rejected, while 1.5 gives 2.
                                    Dim Dias = CInt(verba.Horas)
                                    If Dias = "0" Then
                                        MsgBox("Quantidade de Férias do funcionário: " & Funcionario.CODIGO & " - " & Funcionario.Nome & ", do item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", vbInformation + vbOKOnly)
                                        GoTo FolhaErro
                                    End If
                                End If

                                ' Bonus leave is checked both ways: type 124 requires
                                ' classification 38 or 59, and those classifications require type
                                ' 124.
                                If verba.TipoVerba = 124 Then '- Licença Prêmio TCE-SP
                                    If Not verba.CODTAB = 38 And Not verba.CODTAB = 59 Then
                                        MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verba.TipoVerba & " - " & verba.Descricao & ", a Classificação dever ser referente a Licença Prêmio. (Ex.: 38 ou 59)" & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                        GoTo FolhaErro
                                    End If
                                ElseIf verba.CODTAB = 38 Or verba.CODTAB = 59 Then '-Licença Prêmio
                                    If Not verba.TipoVerba = 124 Then
                                        MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verba.CODTAB & " - " & verba.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 124 - Licença-Prêmio Indenizada." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                        GoTo FolhaErro
                                    End If
                                End If
                                If verba.TipoVerba = 124 Then
                                    ' The same rounding rule as for holidays applies: a day count
                                    ' that rounds to 0 stops the run.
                                    Dim Dias = CInt(verba.Horas)
                                    If Dias = "0" Then
                                        MsgBox("Quantidade de Licença Prêmio do funcionário: " & Funcionario.CODIGO & " - " & Funcionario.Nome & ", do item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", vbInformation + vbOKOnly)
                                        GoTo FolhaErro
                                    End If
                                End If
                            End If

                            ' These three fields are overwritten on each pass, so after the loop
                            ' they hold the last item in code order.
                            FolhaOrdinaria.TipoVerba = verba.TipoVerba
                            FolhaOrdinaria.Valor = verba.Valor
                            FolhaOrdinaria.Descricao = verba.Descricao
                            Application.DoEvents()
                        Next


                        ' CInt throws on a non-numeric CODIGO, and the Catch then ends the run.
                        FolhaOrdinaria.Codigo = CInt(Funcionario.CODIGO)
                        FolhaOrdinaria.DataNascimento = Funcionario.DtNasc
                        FolhaOrdinaria.Qualificacao = Funcionario.Qualificacao
                        FolhaOrdinaria.Ativid = Funcionario.Ativid
                        ' Every row from this loop is marked as not a pensioner.
                        FolhaOrdinaria.Pensionista = "N"
                        FolhaVerificada.Add(FolhaOrdinaria)

                    End If

' Each silent skip in the staff loop lands here, so skipped records still move the progress bar.
Proximo:
                    Application.DoEvents()
                    BarraCarregamento.EditValue += 1
                Next
            End If

            ' The second query returns pensioners and retirees. Its Funcionario argument is the
            ' last staff record read, or the empty instance created above if the staff loop did
            ' not run.
            Dim PensionistaAposentados As New List(Of Funcionario)

            ' As with staff, if neither checkbox is checked this list stays empty and the
            ' pensioner loop is skipped.
            If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then 'Mensal e Rescisão
                PensionistaAposentados = New FolhaOrdinariaBusiness().CalculoMensalRescisorioPensionista(Funcionario, sql)
            ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then ' Mensal
                PensionistaAposentados = New FolhaOrdinariaBusiness().CalculoMensalPensionista(Funcionario, sql)
            ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then 'Rescisório
                PensionistaAposentados = New FolhaOrdinariaBusiness().CalculoRescisorioPensionista(Funcionario, sql)
            End If

            ' The progress bar restarts at zero for the second loop, with the pensioner count as
            ' its maximum.
            If PensionistaAposentados.Count > 0 Then ' validação de registros de Funcionários
                BarraCarregamento.EditValue = 0
                BarraCarregamento.Properties.Maximum = PensionistaAposentados.Count
                For Each Funcionario In PensionistaAposentados ' inicio Laço FOR
                    Dim FolhaOrdinaria As New FolhaOrdinaria

                    If Funcionario.NaoGeraAposentado = 1 Then 'aqui é apenas para sair
                        GoTo ProximoPensionista
                    Else
                        ' Unlike the staff loop, CodigoTCE is not considered here: FuncaoComissao
                        ' is used when fxsal_fc_calc is True, and CGFuncao otherwise.
                        If Not IsNothing(Funcionario.fxsal_fc_calc) AndAlso Funcionario.fxsal_fc_calc = True Then
                            CodigoCargoFuncao = Funcionario.FuncaoComissao
                        Else
                            CodigoCargoFuncao = Funcionario.CGFuncao
                        End If

                        ' A person not found by VerificaFuncionario gets a message and is skipped,
                        ' but the run goes on. This is the only message in this loop that does not
                        ' jump to FolhaErro.
                        Dim Aposentado = New FolhaOrdinariaBusiness().VerificaFuncionario(Funcionario)
                        If Aposentado Is Nothing Then
                            MsgBox("Chapa " & Funcionario.CODIGO & " não encontrada na tabela AFPAI09.", vbCritical + vbOKOnly)
                        Else
                            ' A court-ordered pension flag skips the person whether it is "s" or
                            ' "S". Convert.ToString turns a missing value into an empty string, so
                            ' a missing flag does not skip.
                            If Convert.ToString(Funcionario.PensaoJudicial) = "s" Or Convert.ToString(Funcionario.PensaoJudicial) = "S" Then
                                GoTo ProximoPensionista
                            End If
                            If IsNothing(Funcionario.CPF) Or Not Len(Funcionario.CPF) = 11 Then
                                MsgBox("Favor verificar CPF do funcionário: " & Funcionario.CODIGO & " - " & Funcionario.Nome)
                                GoTo FolhaErro
                            End If

                            FolhaOrdinaria.PensaoJudicial = Funcionario.PensaoJudicial
                            ' A missing function stops the run. The message shows CGFuncao even
                            ' when CodigoCargoFuncao was taken from FuncaoComissao.
                            Dim Funcao = New FolhaOrdinariaBusiness().VerificaFuncao(Funcionario)
                            If Funcao Is Nothing Then
                                MsgBox($"Função " & Funcionario.CGFuncao & $" - não encontrada no cadastro de função. Chapa: " & Funcionario.CODIGO, vbInformation + vbOKOnly)
                                GoTo FolhaErro

                            Else
                                ' The same mapping as for staff: PROVIMENTO "3" gives 1 and
                                ' anything else gives 2.
                                If Funcionario.PROVIMENTO = "3" Then
                                    FolhaOrdinaria.CargoPolitico = 1
                                Else
                                    FolhaOrdinaria.CargoPolitico = 2
                                End If

                                ' Only TIPOCADASTRO 2 gives Cargo "S" here. The value 1 is not
                                ' treated separately in this loop.
                                If Funcionario.TIPOCADASTRO = 2 Then
                                    FolhaOrdinaria.Cargo = "S"
                                Else
                                    FolhaOrdinaria.Cargo = "N"
                                End If

                                ' The blank test below uses these copies of the person's own
                                ' codes, not the row fields, so a missing code leads to the Audesp
                                ' pair.
                                Dim CodigoEntidadeFuncao = Funcionario.Entidade
                                Dim CodigoMunicipioFuncao = Funcionario.Municipio

                                If Not IsNothing(Funcionario.Entidade) Then
                                    FolhaOrdinaria.CodigoEntidadeFuncao = Funcionario.Entidade
                                End If

                                If Not IsNothing(Funcionario.Municipio) Then
                                    FolhaOrdinaria.CodigoMunicipioFuncao = Funcionario.Municipio
                                End If

                                If CodigoEntidadeFuncao = "" Or CodigoMunicipioFuncao = "" Then
                                    FolhaOrdinaria.CodigoEntidadeFuncao = Entidade
                                    FolhaOrdinaria.CodigoMunicipioFuncao = Municipio
                                End If

                                ' The person is looked up again. If this second lookup returns
                                ' Nothing, name, birth date, CPF and pensioner flags stay unset,
                                ' but the row still goes on to the amount checks and can be added.
                                Dim Aposentado2 = New FolhaOrdinariaBusiness().VerificaFuncionario(Funcionario)

                                If Aposentado2 IsNot Nothing Then
                                    If Convert.ToString(Funcionario.PensaoJudicial) = "S" Then
                                        FolhaOrdinaria.PensaoJudicial = Funcionario.PensaoJudicial

                                        If IsNothing(Funcionario.CPF) Or Not Len(Funcionario.CPF) = 11 Then
                                            MsgBox("Favor verificar CPF do funcionário: " & Funcionario.CODIGO & " - " & Funcionario.Nome)
                                            GoTo FolhaErro
                                        End If
                                    End If
                                    FolhaOrdinaria.Nome = Funcionario.Nome

                                    FolhaOrdinaria.DataNascimento = Funcionario.DtNasc
                                    FolhaOrdinaria.CPF = Funcionario.CPF

                                    ' The row's CPF must be present and exactly 11 characters
                                    ' long, or the run stops.
                                    If IsNothing(FolhaOrdinaria.CPF) Then
                                        MsgBox($"CPF do Pensionista/Aposentado: " & Funcionario.CODIGO & " - " & Funcionario.Nome & $" inválido.", vbCritical + vbOKOnly)
                                        GoTo FolhaErro
                                    Else
                                        If Not Len(FolhaOrdinaria.CPF) = 11 Then
                                            MsgBox($"CPF do Pensionista/Aposentado: " & Funcionario.CODIGO & " - " & Funcionario.Nome & $" inválido.", vbCritical + vbOKOnly)
                                            GoTo FolhaErro
                                        End If

                                    End If
                                    FolhaOrdinaria.Pensionista = ""
                                    ' Movement types "10" and "6" mark a pensioner. A pensioner
                                    ' needs a Qualificacao from 1 to 6, and the value 6 also needs
                                    ' a non-blank Especificar text.
                                    If Funcionario.TIPMOVTO = "10" Or Funcionario.TIPMOVTO = "6" Then
                                        FolhaOrdinaria.Pensionista = "S"

                                        If IsNothing(Funcionario.Qualificacao) Then
                                            MsgBox($"Qualificação do Pensionista: " & Funcionario.CODIGO & " - " & Funcionario.Nome & $" inválido.", vbCritical + vbOKOnly)
                                            GoTo FolhaErro
                                        Else
                                            If Funcionario.Qualificacao < 1 Or Funcionario.Qualificacao > 6 Then
                                                MsgBox($"Qualificação do Pensionista: " & Funcionario.CODIGO & " - " & Funcionario.Nome & $" inválido.", vbCritical + vbOKOnly)
                                                GoTo FolhaErro
                                            End If
                                        End If

                                        If Funcionario.Qualificacao = 6 Then
                                            If IsNothing(Funcionario.Especificar) Then
                                                MsgBox($"Favor especificar a qualificação do Pensionista: " & Funcionario.CODIGO & " - " & Funcionario.Nome & $" inválido.", vbCritical + vbOKOnly)
                                                GoTo FolhaErro
                                            Else
                                                If Funcionario.Especificar = "" Then
                                                    MsgBox($"Favor especificar a qualificação do Pensionista: " & Funcionario.CODIGO & " - " & Funcionario.Nome & $" inválido.", vbCritical + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If

                                                FolhaOrdinaria.Especificar = Funcionario.Especificar
                                            End If
                                        End If
                                        FolhaOrdinaria.Qualificacao = Funcionario.Qualificacao
                                    Else
                                        FolhaOrdinaria.Pensionista = "N"
                                    End If

                                    ' Pensionista is set again from the same movement test, so the
                                    ' result matches the assignment just above.
                                    If Funcionario.TIPMOVTO = "10" Or Funcionario.TIPMOVTO = "6" Then
                                        FolhaOrdinaria.Pensionista = "S"
                                    Else
                                        FolhaOrdinaria.Pensionista = "N"
                                    End If
                                End If

                                ' Pensioner amounts use their own method family, chosen by the
                                ' same checkbox pair.
                                If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then 'Mensal e Rescisão
                                    FolhaOrdinaria.Vencimento = New FolhaOrdinariaBusiness().CalculoMenResVencimentoPensionista(Funcionario)
                                ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then ' Mensal
                                    FolhaOrdinaria.Vencimento = New FolhaOrdinariaBusiness().CalculoMensalVencimentoPensionista(Funcionario)
                                ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then 'Rescisório
                                    FolhaOrdinaria.Vencimento = New FolhaOrdinariaBusiness().CalculoRescisorioVencimentoPensionista(Funcionario)
                                End If

                                If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then 'Mensal e Rescisão
                                    FolhaOrdinaria.Desconto = New FolhaOrdinariaBusiness().CalculoMenResDescontoPensionista(Funcionario)
                                ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then ' Mensal
                                    FolhaOrdinaria.Desconto = New FolhaOrdinariaBusiness().CalculoMensalDescontoPensionista(Funcionario)
                                ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then 'Rescisório
                                    FolhaOrdinaria.Desconto = New FolhaOrdinariaBusiness().CalculoRescisorioDescontoPensionista(Funcionario)
                                End If

                                ' Continue For jumps past the ProximoPensionista label, so this
                                ' branch calls DoEvents and moves the progress bar itself. Without
                                ' that, each skipped zero-amount row would leave the bar short.
                                If FolhaOrdinaria.Vencimento = 0 And FolhaOrdinaria.Desconto = 0 Then
                                    Application.DoEvents()
                                    BarraCarregamento.EditValue += 1
                                    Continue For
                                Else
                                    ' For example, Vencimento 1800 and Desconto 200 give Liquido
                                    ' 1600.
                                    FolhaOrdinaria.Liquido = FolhaOrdinaria.Vencimento - FolhaOrdinaria.Desconto
                                    If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then 'Mensal e Rescisão
                                        FolhaOrdinaria.VerbaPensionistaList = New FolhaOrdinariaBusiness().VerificaPensionistaMensalRescisorio(Funcionario)
                                    ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then ' Mensal
                                        FolhaOrdinaria.VerbaPensionistaList = New FolhaOrdinariaBusiness().VerificaPensionistaMensal(Funcionario)
                                    ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then 'Rescisório
                                        FolhaOrdinaria.VerbaPensionistaList = New FolhaOrdinariaBusiness().VerificaPensionistaRescisorio(Funcionario)
                                    End If
                                    ' Sorted by code for the same reasons as staff items: the
                                    ' lowest failing code is reported first, and the last item
                                    ' supplies the row's fields.
                                    FolhaOrdinaria.VerbaPensionistaList = FolhaOrdinaria.VerbaPensionistaList.OrderBy(Function(x) x.Codigo).ToList

                                    For Each verba In FolhaOrdinaria.VerbaPensionistaList 'Validar toda lista para que seja enviado o arquivo
                                        If verba.ExisteItem = True Or verba.ExisteItem = False Then
                                            If IsNothing(verba.TipoVerba) Then
                                                MsgBox($"Item " & verba.Codigo & " - " & verba.Descricao & " falta preencher Tipo de Verba.", vbInformation + vbOKOnly)
                                                GoTo FolhaErro
                                            Else
                                                ' The same rule as for staff: codes below 500 need a
                                                ' type starting with 1, and codes from 500 up need a
                                                ' type starting with 2.
                                                If verba.Codigo < 500 And Not Mid(verba.TipoVerba, 1, 1) = 1 Then
                                                    MsgBox("Tipo de Verba inválido. Item: " & verba.Codigo & " - " & verba.Descricao, vbInformation + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If

                                                If verba.Codigo >= 500 And Not Mid(verba.TipoVerba, 1, 1) = 2 Then
                                                    MsgBox("Tipo de Verba inválido. Item: " & verba.Codigo & " - " & verba.Descricao, vbInformation + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If
                                            End If
                                        Else
                                            MsgBox($"Item " & verba.Codigo & " não cadastrado!", vbCritical + vbOKOnly)
                                            GoTo FolhaErro
                                        End If

                                        ' The same date gate as in the staff loop, applied to
                                        ' pensioner items.
                                        If Date.Compare(Now, New Date(2020, 7, 1)) >= 0 Then
                                            If verba.TipoVerba = 107 Then ' Hora extra TCE-SP 
                                                If Not verba.CODTAB = 42 Then
                                                    MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verba.TipoVerba & " - " & verba.Descricao & ", a Classificação dever ser = 42 - Hora Extra." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If
                                            ElseIf verba.CODTAB = 42 Then
                                                If Not verba.TipoVerba = 107 Then
                                                    MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verba.CODTAB & " - " & verba.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 107 - Hora Extra." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If
                                            End If

                                            If verba.TipoVerba = 107 Then
                                                Dim Hora = dbPrincipal.FormatDecimal(verba.Horas, 2).ToString.Replace(",", ".")
                                                If Hora = "0.00" Then
                                                    MsgBox("Quantidade de Horas do funcionário: " & Funcionario.CODIGO & " - " & Funcionario.Nome & ", do item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", vbInformation + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If
                                            End If

                                            If verba.TipoVerba = 123 Then 'Ferias TCE-SP
                                                ' Unlike the staff check, classification 35 is not
                                                ' accepted for type 123 here.
                                                If Not verba.CODTAB = 31 And Not verba.CODTAB = 32 And Not verba.CODTAB = 36 And Not verba.CODTAB = 76 And Not verba.CODTAB = 88 Then
                                                    MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verba.TipoVerba & " - " & verba.Descricao & ", a Classificação dever ser referente a Férias. (Ex.: 31,32,36,76 ou 88)" & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If
                                            ElseIf verba.CODTAB = 31 Or verba.CODTAB = 32 Or verba.CODTAB = 36 Or verba.CODTAB = 76 Or verba.CODTAB = 88 Then
                                                If Not verba.TipoVerba = 123 Then
                                                    MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verba.CODTAB & " - " & verba.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 123 - Férias." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If
                                            End If

                                            If verba.TipoVerba = 123 Then
                                                ' CInt rounds a .5 to the nearest even integer, so
                                                ' any day count below 1.5 other than exactly 1
                                                ' rounds to 0 or 2; a result of 0 stops the run.
                                                Dim Dias = CInt(verba.Horas)
                                                If Dias = "0" Then
                                                    MsgBox("Quantidade de Férias do funcionário: " & Funcionario.CODIGO & " - " & Funcionario.Nome & ", do item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", vbInformation + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If
                                            End If

                                            If verba.TipoVerba = 124 Then 'Licença Prêmio TCE-SP
                                                If Not verba.CODTAB = 38 And Not verba.CODTAB = 59 Then
                                                    MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verba.TipoVerba & " - " & verba.Descricao & ", a Classificação dever ser referente a Licença Prêmio. (Ex.: 38 ou 59)" & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If
                                            ElseIf verba.CODTAB = 38 Or verba.CODTAB = 59 Then
                                                If Not verba.TipoVerba = 124 Then
                                                    MsgBox("Cadastro do Item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verba.CODTAB & " - " & verba.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 124 - Licença-Prêmio Indenizada." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Ordinária.", vbInformation + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If
                                            End If

                                            If verba.TipoVerba = 124 Then
                                                Dim Dias = CInt(verba.Horas)
                                                If Dias = "0" Then
                                                    MsgBox("Quantidade de Licença Prêmio do funcionário: " & Funcionario.CODIGO & " - " & Funcionario.Nome & ", do item: " & verba.Codigo & " - " & verba.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", vbInformation + vbOKOnly)
                                                    GoTo FolhaErro
                                                End If
                                            End If
                                        End If

                                        ' After the loop these fields hold the item with the
                                        ' highest code.
                                        FolhaOrdinaria.TipoVerba = verba.TipoVerba
                                        FolhaOrdinaria.Valor = verba.Valor
                                        FolhaOrdinaria.Descricao = verba.Descricao
                                        Application.DoEvents()
                                    Next

                                    ' Only pensioner rows with at least one non-zero amount and
                                    ' all their items valid reach this point.
                                    FolhaOrdinaria.Codigo = CInt(Funcionario.CODIGO)
                                    FolhaPensionista.Add(FolhaOrdinaria)
                                End If
                            End If
                        End If
                    End If
' Skips in the pensioner loop land here, so the progress bar still advances for them.
ProximoPensionista:
                    Application.DoEvents()
                    BarraCarregamento.EditValue += 1
                Next
            End If

            ' FolhaGrid is a field of the form. It is rebuilt from scratch on each successful pass
            ' through both loops, with all staff rows first and then all pensioner rows.
            FolhaGrid = New List(Of FolhaOrdinaria)
            FolhaGrid.AddRange(FolhaVerificada)
            FolhaGrid.AddRange(FolhaPensionista)
            For Each item In FolhaGrid
                ' Every row starts as Pendente, both as the enum value and as its name in text.
                item.Status = EnumHelper.Status.Pendente
                item.StatusDescricao = EnumHelper.Status.Pendente.ToString
            Next

            ' Any active staff member without a department record ends the run here, after a
            ' message giving the count. FolhaGrid has already been filled at this point, but Exit
            ' Function returns Nothing.
            If ListaLotacaoHistorico.Count > 0 Then
                MsgBox("Foram encontradas: " & ListaLotacaoHistorico.Count & " especificações Lotação/Historico de Lotação dos funcionário!", vbInformation)
                Dim report As New StiReport

                ' The report layout is loaded from the relatorios folder under the application's
                ' startup path.
                report.Load(Application.StartupPath + "\relatorios\" + "registros_ErroLotacaoHistorico.mrt")
                ' The layout's own database connections are cleared, so the report reads only the
                ' data registered below.
                report.Dictionary.Databases.Clear()

                Dim f = New FirmaBusiness().GetFirma

                ' The names "Firma" and "LotacaoHistorico" must match the data source names used
                ' in the layout file.
                report.RegData("Firma", f)
                report.RegData("LotacaoHistorico", ListaLotacaoHistorico)
                ' The report is compiled after its data is registered and before it is shown.
                report.Compile()
                report.Show()
                Exit Function
            End If

            ' Reached only when every record passed its checks or was skipped, and no department
            ' record was missing.
            Return FolhaGrid

        Catch ex As Exception
            ' Any exception, such as a failed CInt on a code or a failed query, shows its message
            ' and ends the run with Nothing.
            MsgBox("Erro ao verificar a Folha Ordinária." & vbCrLf & vbCrLf & ex.Message, vbCritical + vbOKOnly)
            Return Nothing
        End Try
' Every GoTo FolhaErro lands here, outside the Try, and the function returns Nothing, so the run
' stops at the first failing record.
FolhaErro:
    End Function


#End Region

End Class
