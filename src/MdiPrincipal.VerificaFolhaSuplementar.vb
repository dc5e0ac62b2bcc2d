' Builds the supplementary payroll list for the grid in two passes. The first pass covers the
' active, retired and on-leave people returned by the FolhaSuplementarBusiness query for the
' selected calculation mode. The second covers the pensioners returned by the matching pensioner
' query, and both queries are filtered by the sql text passed in. Each person is checked field by
' field and turned into a FolhaSuplementar with function, location, situation, amounts, bank data
' and pay items; records that meet a skip rule are dropped silently. Any failed check shows a
' message box and ends the whole run with Nothing, as does any exception. The result, employees
' first and pensioners after, is also kept in FolhaGridSuplementar, which is reset to an empty
' list at the start of every call.
Partial Public Class MdiPrincipal
    Inherits Form

    ''' <summary>
    ''' Returns the combined list or Nothing. The calculoMensal and calculoRescisorio boxes take
    ''' precedence, and decimoTerceiro is used only when both are unchecked. When none of the three
    ''' is checked, no query runs and an empty list is returned.
    ''' </summary>
    Public Function VerificaFolhaSuplementar(sql As String) As List(Of FolhaSuplementar)
        Try
            ' Reset before any work, because the field is only filled at the very end; an aborted
            ' or failed run therefore leaves it as an empty list instead of the previous result.
            FolhaGridSuplementar = New List(Of FolhaSuplementar)
            ' Holds the function code chosen for the current employee. It is recomputed for every
            ' record before use and also feeds the error messages about functions that are not
            ' found.
            Dim CodigoFuncaoAtualFuncionario As String = ""
            Dim entidadePrincipal As String = ""
            Dim municipioPrincipal As String = ""
            ' Loop variable for the employee pay items, declared here and reused across all
            ' employees.
            Dim verbasFolha As VerbasFolha
            ' Employees and pensioners are collected in separate lists and merged only at the end,
            ' which fixes the output order.
            Dim folhaList As New List(Of FolhaSuplementar)
            Dim pensionistaList As New List(Of FolhaSuplementar)

            ' An empty Funcionario is handed to every first-pass query together with sql; the
            ' employee loop below reuses this same variable as its loop variable.
            Dim funcionario As New Funcionario
            Dim funcionarioBuscaList As New List(Of Funcionario)

            ' The entity and municipality returned here are the fallback codes for employees that
            ' have no entity of their own. If the lookup returns Nothing, both fallbacks stay
            ' empty strings.
            Dim entidadeMunicipio = New FolhaSuplementarBusiness().VerificaAudesp
            If entidadeMunicipio IsNot Nothing Then
                entidadePrincipal = entidadeMunicipio.CadastroEntidade
                municipioPrincipal = entidadeMunicipio.Codigo
            End If
            ' Mode selection: both boxes checked picks the combined query, one box picks its own
            ' query, and the thirteenth-salary box is reached only when both are unchecked. The
            ' same four-way chain is repeated for every amount and item lookup below, so all
            ' copies must keep the same order to stay consistent.
            If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then
                funcionarioBuscaList = New FolhaSuplementarBusiness().CalculoMensalRescisorio(funcionario, sql)
            ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then
                funcionarioBuscaList = New FolhaSuplementarBusiness().CalculoMensal(funcionario, sql)
            ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then
                funcionarioBuscaList = New FolhaSuplementarBusiness().CalculoRescisorio(funcionario, sql)
            ElseIf decimoTerceiroCheckBox.Checked = True Then
                funcionarioBuscaList = New FolhaSuplementarBusiness().CalculoDecimoTerceiro(funcionario, sql)
            End If
            ' The progress bar is sized to the number of employees. Each one advances it once,
            ' whether added or skipped, because every skip path jumps to the label at the end of
            ' the loop body.
            If funcionarioBuscaList.Count > 0 Then
                BarraCarregamento.EditValue = 0
                BarraCarregamento.Properties.Maximum = funcionarioBuscaList.Count
                ' Reuses the outer funcionario variable. After this loop it holds the last
                ' employee iterated, and that object is what the pensioner queries below receive.
                For Each funcionario In funcionarioBuscaList
                    Dim folha As New FolhaSuplementar
                    ' Movement types 7, 9, 17, 18, 19 and 21 give Apo 'S', and any other type
                    ' gives 'N'. This value decides which branch is taken for function, lotação
                    ' and situation further down.
                    If (funcionario.TIPMOVTO = 7) Or (funcionario.TIPMOVTO = 9) Or (funcionario.TIPMOVTO = 17) Or (funcionario.TIPMOVTO = 18) Or (funcionario.TIPMOVTO = 19) Or (funcionario.TIPMOVTO = 21) Then
                        folha.Apo = "S"
                    Else
                        folha.Apo = "N"
                    End If
                    ' Activity '3' records are kept only when VerificaAfastamento finds something.
                    ' They then become Apo 'A', overriding an 'S' set just above; when nothing is
                    ' found, the record is skipped.
                    If funcionario.Ativid = "3" Then
                        Dim afastado = New FolhaSuplementarBusiness().VerificaAfastamento(funcionario)
                        If afastado IsNot Nothing Then
                            folha.Apo = "A"
                        Else
                            GoTo next_record
                        End If
                    End If

                    ' Lets the form process pending messages during the long loop. Because the
                    ' checkboxes are read again for each record, a change made while messages are
                    ' processed would be seen by the mode checks of later records.
                    Application.DoEvents()
                    ' Records flagged with NaoGeraAposentado = 1 are left out of the list.
                    If funcionario.NaoGeraAposentado = 1 Then
                        GoTo next_record
                    End If

                    Application.DoEvents()
                    ' A missing current function aborts the whole run rather than skipping the
                    ' employee, so the caller gets Nothing.
                    If IsNothing(funcionario.CGFuncao) Then
                        MsgBox("Funcionário(a) " & funcionario.CODIGO & " não possui função atual!", MsgBoxStyle.Critical)
                        Exit Function
                    End If

                    ' The function code set in this block is replaced a few lines below by
                    ' CodigoFuncaoAtualFuncionario, so only that later choice reaches the record.
                    folha.CodFirma = funcionario.CodFirma
                    If funcionario.CodigoTCE <> "" Then
                        folha.Funcao = funcionario.CodigoTCE
                    Else
                        folha.Funcao = funcionario.CGFuncao
                    End If


                    ' Picks the function code. When fxsal_fc_calc is present and converts to True,
                    ' FuncaoComissao wins; otherwise a non-empty CodigoTCE is used, and CGFuncao
                    ' only after that. Example: fxsal_fc_calc Nothing, CodigoTCE '' and CGFuncao
                    ' '15' gives '15'. A value in fxsal_fc_calc that CBool cannot convert throws
                    ' and lands in the Catch block.
                    If (IsNothing(funcionario.fxsal_fc_calc) = False AndAlso CBool(funcionario.fxsal_fc_calc) = True) Or IsNothing(funcionario.CGFuncao) Then
                        CodigoFuncaoAtualFuncionario = funcionario.FuncaoComissao
                    Else
                        If funcionario.CodigoTCE <> "" Then
                            CodigoFuncaoAtualFuncionario = funcionario.CodigoTCE
                        Else
                            CodigoFuncaoAtualFuncionario = funcionario.CGFuncao
                        End If
                    End If

                    folha.Funcao = CodigoFuncaoAtualFuncionario

                    Application.DoEvents()

                    Application.DoEvents()
                    If folha.Funcao = "" Then
                        folha.Funcao = "SemInformacaoDeCargo"
                    End If


                    Application.DoEvents()
                    ' People with a judicial pension are skipped, so the PensaoJudicial copied
                    ' next is never 'S'.
                    If funcionario.PensaoJudicial = "S" Then
                        GoTo next_record
                    End If
                    folha.PensaoJudicial = funcionario.PensaoJudicial


                    Application.DoEvents()
                    ' The CPF must be exactly 11 characters; a Nothing CPF has length 0 and fails
                    ' the same test. Either way the whole run stops.
                    If (IsNothing(funcionario.CPF) Or Not Len(funcionario.CPF) = 11) Then
                        MsgBox("Favor verificar CPF do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome & "")
                        Exit Function
                    End If

                    Application.DoEvents()
                    ' Only records that are neither 'S' nor 'A' need a function with GERAAUDESP
                    ' set, and only GERAAUDESP = 1 keeps them. Any other value skips the record,
                    ' and an unset value stops the run. The Situacao stored here is later
                    ' overwritten by the lotação situation.
                    If Not folha.Apo = "S" And Not folha.Apo = "A" Then
                        Dim funcao = New FolhaSuplementarBusiness().VerificaFuncao(funcionario)
                        Application.DoEvents()
                        If funcao IsNot Nothing Then
                            If IsNothing(funcionario.GERAAUDESP) Then
                                MsgBox("Função " & CodigoFuncaoAtualFuncionario & " - " & funcionario.Descricao & " - não informada se gera audesp.", MsgBoxStyle.Information)
                                Exit Function
                            End If
                            folha.Situacao = funcionario.GERAAUDESP
                            If Not funcionario.GERAAUDESP = 1 Then
                                GoTo next_record
                            End If
                        Else

                            ' A function that cannot be found is fatal for every kind of record;
                            ' both branches show the same message.
                            MsgBox("Função " & CodigoFuncaoAtualFuncionario & " esta sendo usada para o funcionário: " & funcionario.CODIGO & " e não foi encontrada no cadastro de função.", MsgBoxStyle.Information)
                            Exit Function
                        End If
                        ' Reached only when funcao was found, since the Else branch exits the
                        ' function.
                        folha.Descricao = funcao.DESCRICAO
                    Else
                        ' Retired and on-leave records start with CargoPolitico 2 and Cargo 'S'.
                        ' CargoPolitico is recomputed from PROVIMENTO below, and Cargo may be
                        ' changed by TIPOCADASTRO.
                        folha.CargoPolitico = 2
                        folha.Cargo = "S"
                        Dim funcao = New FolhaSuplementarBusiness().VerificaFuncao(funcionario)
                        If funcao Is Nothing Then
                            MsgBox("Função " & CodigoFuncaoAtualFuncionario & " esta sendo usada para o funcionário: " & funcionario.CODIGO & " e não foi encontrada no cadastro de função.", MsgBoxStyle.Information)
                            Exit Function
                        End If
                        folha.Descricao = funcao.DESCRICAO
                    End If

                    funcionario.PensaoJudicial = folha.PensaoJudicial
                    ' Sets folha.Funcao once more from CodigoFuncaoAtualFuncionario, which also
                    ' replaces the marker text assigned above when the code was empty.
                    folha.Funcao = CodigoFuncaoAtualFuncionario

                    ' PROVIMENTO 3 gives CargoPolitico 1; anything else gives 2.
                    If funcionario.PROVIMENTO = 3 Then
                        folha.CargoPolitico = 1
                    Else
                        folha.CargoPolitico = 2
                    End If

                    ' TIPOCADASTRO 1 sets TipoCadastroFuncao and leaves Cargo as it was: 'S' for
                    ' Apo 'S' or 'A', unset otherwise. A value of 2 forces Cargo 'S', and any
                    ' other value forces 'N'.
                    If funcionario.TIPOCADASTRO = 1 Then
                        folha.TipoCadastroFuncao = "S"
                    ElseIf funcionario.TIPOCADASTRO = 2 Then
                        folha.Cargo = "S"
                    Else
                        folha.Cargo = "N"
                    End If

                    ' Movement type 20 gives Estagiario 1; all other types give 2.
                    If funcionario.TIPMOVTO = 20 Then
                        folha.Estagiario = 1
                    Else
                        folha.Estagiario = 2
                    End If

                    ' A second lookup of the same person repeats the judicial-pension skip and the
                    ' CPF check on the stored record. When it returns Nothing, the record goes on
                    ' with the data already in hand.
                    Dim funcionarioBusca = New FolhaSuplementarBusiness().VerificaFuncionario(funcionario)
                    If funcionarioBusca IsNot Nothing Then
                        If funcionarioBusca.PensaoJudicial = "S" Then
                            GoTo next_record
                        End If
                        If (IsNothing(funcionarioBusca.CPF) Or Not Len(funcionarioBusca.CPF) = 11) Then
                            MsgBox("Favor verificar CPF do funcionário: " & funcionarioBusca.CODIGO & " - " & funcionarioBusca.Nome & "")
                            Exit Function
                        End If
                    End If
                    ' Every employee record that gets this far has Tipo 2; the pensioner pass sets
                    ' the same value.
                    folha.Tipo = 2

                    folha.CPF = funcionario.CPF
                    folha.Nome = funcionario.Nome


                    ' Employee entity and municipality are copied when present. When the entity
                    ' ends up empty, both codes are replaced together by the VerificaAudesp pair,
                    ' so an employee's own municipality is discarded in that case.
                    If Not IsNothing(funcionario.Entidade) Then
                        folha.CodigoEntidadeFuncao = funcionario.Entidade
                    End If

                    If Not IsNothing(funcionario.Municipio) Then
                        folha.CodigoMunicipioFuncao = funcionario.Municipio
                    End If

                    ' VB string equality treats Nothing as equal to "", so an entity that was
                    ' never set also takes the fallback.
                    If folha.CodigoEntidadeFuncao = "" Then
                        folha.CodigoEntidadeFuncao = entidadePrincipal
                        folha.CodigoMunicipioFuncao = municipioPrincipal
                    End If

                    ' Active records need a lotação entry for their function to get FuncaoGoverno,
                    ' and its absence stops the run. CGFuncao is first converted to Integer, so a
                    ' non-numeric code throws and lands in the Catch block.
                    If Not folha.Apo = "S" And Not folha.Apo = "A" Then
                        Dim CodigoFuncao As Integer = funcionario.CGFuncao

                        Dim lotacaoFuncao = New FolhaSuplementarBusiness().VerificaLotacao(funcionario, CodigoFuncao)
                        If lotacaoFuncao IsNot Nothing Then
                            folha.FuncaoGoverno = lotacaoFuncao.FUNCAOGOVERNO
                        Else
                            MsgBox("Não foram encontradas especificações na Lotação/Historico de Lotação do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome & "")
                            Exit Function
                        End If
                    End If

                    ' CInt rounds a fractional RegimeJuridico to the nearest integer, with ties
                    ' going to the even one, and throws on text it cannot convert.
                    folha.RegimeJuridico = CInt(funcionario.RegimeJuridico)


                    ' Where the situation comes from depends on Apo. Active records take it from
                    ' Lotacao and abort if none is found. 'A' records take it from
                    ' SituacaoLotacao, or 1 when that returns Nothing, and 'S' records always get
                    ' 2. Retired and on-leave records also get FuncaoGoverno 0, since the lotação
                    ' lookup above was skipped for them.
                    If Not folha.Apo = "S" And Not folha.Apo = "A" Then
                        Dim lotacao = New FolhaSuplementarBusiness().Lotacao(funcionario)
                        If lotacao IsNot Nothing Then
                            folha.Situacao = lotacao.SITUACAO
                        Else
                            MsgBox("Não foram encontradas especificações na Lotação/Historico de Lotação, do Cargo/Função Atual : " & funcionario.CGFuncao & " do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome & "")
                            Exit Function
                        End If
                    Else
                        folha.FuncaoGoverno = 0
                        If folha.Apo = "A" Then
                            Dim afastamentoPeriodo = New FolhaSuplementarBusiness().SituacaoLotacao(funcionario)
                            If afastamentoPeriodo Is Nothing Then
                                folha.Situacao = 1
                            Else
                                folha.Situacao = afastamentoPeriodo.SITUACAO
                            End If
                        Else
                            folha.Situacao = 2
                        End If
                    End If


                    ' These defaults are replaced on the next two lines: TetoConstitucional 1
                    ' gives AcimaTeto 1 and anything else 2, and a Nothing Processo gives "". IIf
                    ' evaluates both branches before choosing; here neither branch calls anything.
                    folha.AcimaTeto = 2
                    folha.ProcessoJudicial = ""

                    folha.AcimaTeto = IIf(funcionario.TetoConstitucional = 1, 1, 2)
                    folha.ProcessoJudicial = IIf(Not IsNothing(funcionario.Processo), funcionario.Processo, "")

                    ' Gross amount for the selected mode. With no mode checked this loop is never
                    ' reached, because the employee list stays empty.
                    If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then
                        folha.Vencimento = New FolhaSuplementarBusiness().CalculoMensalRescisorioVencimento(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then
                        folha.Vencimento = New FolhaSuplementarBusiness().CalculoMensalVencimento(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then
                        folha.Vencimento = New FolhaSuplementarBusiness().CalculoRescisorioVencimento(funcionario)
                    ElseIf decimoTerceiroCheckBox.Checked = True Then
                        folha.Vencimento = New FolhaSuplementarBusiness().CalculoDecimoTerceiroVencimento(funcionario)
                    End If

                    ' Discount total for the same mode, read through the matching
                    ' FolhaSuplementarBusiness call.
                    If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then
                        folha.Desconto = New FolhaSuplementarBusiness().CalculoMensalRescisorioDesconto(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then
                        folha.Desconto = New FolhaSuplementarBusiness().CalculoMensalDesconto(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then
                        folha.Desconto = New FolhaSuplementarBusiness().CalculoRescisorioDesconto(funcionario)
                    ElseIf decimoTerceiroCheckBox.Checked = True Then
                        folha.Desconto = New FolhaSuplementarBusiness().CalculoDecimoTerceiroDesconto(funcionario)
                    End If
                    ' Net equals gross minus discounts, e.g. 3000.00 − 450.00 = 2550.00. The whole
                    ' net first goes to ValorPagto, with ValorPagtoOutra set to the text '0.00'.
                    folha.Liquido = folha.Vencimento - folha.Desconto
                    folha.ValorPagto = folha.Liquido
                    folha.ValorPagtoOutra = "0.00"

                    ' Payment type comes from the bank record found for funcionario.Banco; a
                    ' missing record or a non-numeric COD_BANCO aborts the run. Code 0 gives
                    ' TipoPagto 2 and moves the whole net into ValorPagtoOutra. A positive code
                    ' gives TipoPagto 1, and a negative one aborts. Example: with a net of 2550.00
                    ' and code '000', CInt gives 0 and the comparison with the text '000' also
                    ' reads 0, so ValorPagtoOutra becomes 2550.00 and ValorPagto '0.00'.
                    Dim banco = New FolhaSuplementarBusiness().VerificaBanco(funcionario.Banco)
                    If banco IsNot Nothing Then


                        If Not IsNumeric(banco.COD_BANCO) Then
                            MsgBox("Favor corrigir o cadastro do Banco de pagamento do funcionario: " & funcionario.CODIGO & " - " & funcionario.Nome & " - Selecionando o banco válido.", MsgBoxStyle.Critical)
                            ' Return Nothing ends the run the same way as the Exit Function calls
                            ' elsewhere; both leave the return value as Nothing.
                            Return Nothing
                        Else
                            ' The BcoPagto stored here is replaced by funcionario.Banco right
                            ' after the bank checks.
                            folha.Banco = funcionario.BcoPagto
                            If CInt(banco.COD_BANCO) = "000" Then
                                folha.TipoPagto = 2
                                folha.ValorPagtoOutra = folha.ValorPagto
                                folha.ValorPagto = "0.00"
                            ElseIf banco.COD_BANCO > 0 Then
                                folha.TipoPagto = 1
                            Else
                                MsgBox("Forma de pagamento não identificada, verifique banco de pagamento do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome, MsgBoxStyle.Information)
                                Return Nothing
                            End If
                        End If

                    Else
                        MsgBox("Forma de pagamento não identificada, verifique banco de pagamento do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome, MsgBoxStyle.Information)
                        Return Nothing
                    End If
                    ' The agency loses its leading zeros and hyphens, e.g. '0012-3' becomes '123'.
                    ' The account loses dots, hyphens and spaces, e.g. '12.345-6' becomes
                    ' '123456'. A Nothing Agencia or NumeroConta throws, and the run ends in the
                    ' Catch block.
                    folha.Agencia = funcionario.Agencia.TrimStart("0"c).Replace("-", "")
                    folha.ContaCorrente = Trim(funcionario.NumeroConta.ToString().Replace(".", "").Replace("-", ""))
                    folha.ContaCorrente = folha.ContaCorrente.Replace(" ", "")
                    folha.Banco = funcionario.Banco
                    folha.Codigo = funcionario.CODIGO

                    ' Pay items are fetched for the same mode as the amounts above.
                    If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then
                        folha.VerbaList = New FolhaSuplementarBusiness().VerificaVerbaMensalRescisorio(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then
                        folha.VerbaList = New FolhaSuplementarBusiness().VerificaVerbaMensal(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then
                        folha.VerbaList = New FolhaSuplementarBusiness().VerificaVerbaRescisorio(funcionario)
                    ElseIf decimoTerceiroCheckBox.Checked = True Then
                        folha.VerbaList = New FolhaSuplementarBusiness().VerificaDecimoTerceiro(funcionario)
                    End If

                    ' Sorting on Not ExisteItem puts items with ExisteItem True first, because
                    ' False orders before True. OrderBy is stable, so each group keeps the order
                    ' returned by the business layer.
                    folha.VerbaList = folha.VerbaList.OrderBy(Function(x) Not x.ExisteItem).ToList()

                    For Each verbasFolha In folha.VerbaList
                        ' Each item needs a TipoVerba whose first digit matches its code range.
                        ' Codes below 500 need a TipoVerba starting with 1, and codes 500 and
                        ' above need one starting with 2. Example: item 120 with TipoVerba 107
                        ' passes, while item 610 with 107 stops the run.
                        If verbasFolha.ExisteItem = True Or verbasFolha.ExisteItem = False Then
                            If IsNothing(verbasFolha.TipoVerba) Then
                                MsgBox("Item " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & " falta preencher Tipo de Verba.", MsgBoxStyle.Information)
                                Exit Function
                            End If
                            If verbasFolha.Codigo < 500 And Not CInt(Mid(verbasFolha.TipoVerba, 1, 1)) = 1 Then
                                MsgBox("Tipo de Verba inválido. Item: " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & "", MsgBoxStyle.Information)
                                Exit Function
                            End If
                            If verbasFolha.Codigo >= 500 And Not CInt(Mid(verbasFolha.TipoVerba, 1, 1)) = 2 Then
                                MsgBox("Tipo de Verba inválido. Item: " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & "", MsgBoxStyle.Information)
                                Exit Function
                            End If
                        Else
                            MsgBox("Item " & verbasFolha.Codigo & " não cadastrado!", MsgBoxStyle.Critical)
                            Exit Function
                        End If
                        ' The classification checks below run only once the system clock reaches
                        ' the cut-off in this condition. They pair TipoVerba and CODTAB both ways:
                        ' 107 with 42; 123 with 31, 32, 36, 76 or 88; and 124 with 38 or 59. A
                        ' mismatch in either direction stops the run.
                        If Now >= New Date(2020, 7, 1) Then
                            If verbasFolha.TipoVerba = 107 Then
                                If Not verbasFolha.CODTAB = 42 Then
                                    MsgBox("Cadastro do Item: " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verbasFolha.TipoVerba & " - " & verbasFolha.Descricao & ", a Classificação dever ser = 42 - Hora Extra." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbasFolha.CODTAB = 42 Then
                                If Not verbasFolha.TipoVerba = 107 Then
                                    MsgBox("Cadastro do Item: " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verbasFolha.CODTAB & " - " & verbasFolha.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 107 - Hora Extra." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbasFolha.TipoVerba = 107 Then
                                ' Hours for TipoVerba 107 are formatted to two decimals with the
                                ' comma turned into a dot, and a result of '0.00' stops the run.
                                Dim quantidadeHoras As String = dbPrincipal.FormatDecimal(verbasFolha.Horas, 2).ToString.Replace(",", ".")
                                If quantidadeHoras = "0.00" Then
                                    MsgBox("Quantidade de Horas do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome & ", do item: " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbasFolha.TipoVerba = 123 Then
                                If Not verbasFolha.CODTAB = 31 And Not verbasFolha.CODTAB = 32 And Not verbasFolha.CODTAB = 36 And Not verbasFolha.CODTAB = 76 And Not verbasFolha.CODTAB = 88 Then
                                    MsgBox("Cadastro do Item: " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verbasFolha.TipoVerba & " - " & verbasFolha.Descricao & ", a Classificação dever ser referente a Férias. (Ex.: 31,32,36,76 ou 88)" & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbasFolha.CODTAB = 31 Or verbasFolha.CODTAB = 32 Or verbasFolha.CODTAB = 36 Or verbasFolha.CODTAB = 76 Or verbasFolha.CODTAB = 88 Then
                                If Not verbasFolha.TipoVerba = 123 Then
                                    MsgBox("Cadastro do Item: " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verbasFolha.CODTAB & " - " & verbasFolha.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 123 - Férias." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbasFolha.TipoVerba = 123 Then
                                ' For TipoVerba 123 the hours are converted to Integer, rounding
                                ' ties to even. A numeric 0.4 or 0.5 therefore becomes 0 and stops
                                ' the run, while 1.5 becomes 2 and passes.
                                Dim quantidadeFerias As Integer = verbasFolha.Horas
                                If quantidadeFerias = "0" Then
                                    MsgBox("Quantidade de Férias do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome & ", do item: " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbasFolha.TipoVerba = 124 Then
                                If Not verbasFolha.CODTAB = 38 And Not verbasFolha.CODTAB = 59 Then
                                    MsgBox("Cadastro do Item: " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verbasFolha.TipoVerba & " - " & verbasFolha.Descricao & ", a Classificação dever ser referente a Licença Prêmio. (Ex.: 38 ou 59)" & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbasFolha.CODTAB = 38 Or verbasFolha.CODTAB = 59 Then
                                If Not verbasFolha.TipoVerba = 124 Then
                                    MsgBox("Cadastro do Item: " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verbasFolha.CODTAB & " - " & verbasFolha.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 124 - Licença-Prêmio Indenizada." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbasFolha.TipoVerba = 124 Then
                                ' Same Integer conversion and zero test for TipoVerba 124.
                                Dim quantidadeLicPremio As Integer = verbasFolha.Horas
                                If quantidadeLicPremio = "0" Then
                                    MsgBox("Quantidade de Licença Prêmio do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome & ", do item: " & verbasFolha.Codigo & " - " & verbasFolha.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                        End If
                        ' These fields are overwritten by every item, so after the loop they hold
                        ' the last item's type, value and description. Whenever the list is not
                        ' empty, this also replaces the function description set earlier.
                        folha.TipoVerba = verbasFolha.TipoVerba
                        folha.Valor = verbasFolha.Valor
                        folha.Descricao = verbasFolha.Descricao
                    Next

                    '' dados informados parte B
                    folha.Codigo = funcionario.CODIGO
                    ' Birth date and Qualificacao are copied unchanged; the pensioner pass checks
                    ' Qualificacao, this pass does not.
                    folha.DataNascimento = funcionario.DtNasc

                    folha.Qualificacao = funcionario.Qualificacao


                    ' Movement types 10 and 6 give Pensionista 'S'. TIPMOVTO is compared with text
                    ' here and with numbers above, and VB converts before comparing.
                    If funcionario.TIPMOVTO = "10" Or funcionario.TIPMOVTO = "6" Then
                        folha.Pensionista = "S"
                    Else
                        folha.Pensionista = "N"
                    End If
                    '' inclusão dos campos que já estão exigidos!
                    folha.Status = EnumHelper.Status.Pendente
                    ' New records start as Pendente, with the enum name as the description.
                    folha.StatusDescricao = EnumHelper.Status.Pendente.ToString
                    ' Only records that reach this point are added; skipped ones jump past it.
                    folhaList.Add(folha)

' Shared target of every skip in the employee loop. The progress bar advances here once for each
' employee, added or not.
next_record:
                    Application.DoEvents()
                    BarraCarregamento.EditValue += 1
                Next
            End If

            ' Second pass: the pensioner query for the same mode, called with sql and the
            ' funcionario left behind by the first loop.
            funcionarioBuscaList = New List(Of Funcionario)
            If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then
                funcionarioBuscaList = New FolhaSuplementarBusiness().CalculoMensalRescisorioPensionista(funcionario, sql)
            ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then
                funcionarioBuscaList = New FolhaSuplementarBusiness().CalculoMensalPensionista(funcionario, sql)
            ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then
                funcionarioBuscaList = New FolhaSuplementarBusiness().CalculoRescisorioPensionista(funcionario, sql)
            ElseIf decimoTerceiroCheckBox.Checked = True Then
                funcionarioBuscaList = New FolhaSuplementarBusiness().CalculoDecimoTerceiroPensionista(funcionario, sql)
            End If


            ' The progress bar restarts at 0 and is resized for the pensioners.
            If funcionarioBuscaList.Count > 0 Then

                BarraCarregamento.EditValue = 0
                BarraCarregamento.Properties.Maximum = funcionarioBuscaList.Count

                For Each funcionario In funcionarioBuscaList
                    Dim folha As New FolhaSuplementar

                    ' Pensioners flagged NaoGeraAposentado = 1 are skipped just like employees.
                    If funcionario.NaoGeraAposentado = 1 Then
                        GoTo next_pensionista
                    End If

                    folha.CodFirma = funcionario.CodFirma
                    folha.Nome = funcionario.Nome

                    ' A birth date that IsDate does not accept stops the run.
                    If Not IsDate(funcionario.DtNasc) Then
                        MsgBox("Falta preencher data de nascimento do pensionista: " & funcionario.CODIGO & " - " & funcionario.Nome & ".", MsgBoxStyle.Information)
                        Exit Function
                    End If

                    folha.DataNascimento = funcionario.DtNasc
                    folha.Tipo = 2
                    ' The CPF is copied before it is checked. A Nothing CPF and a CPF not 11
                    ' characters long give separate messages, and the second one shows the CPF
                    ' itself.
                    folha.CPF = funcionario.CPF

                    If (IsNothing(funcionario.CPF)) Then
                        MsgBox("CPF do Pensionista: " & funcionario.CODIGO & " - " & funcionario.Nome & " inválido.", MsgBoxStyle.Critical)
                        Exit Function
                    Else
                        If Not Len(funcionario.CPF) = 11 Then
                            MsgBox("CPF do Pensionista: " & funcionario.CODIGO & " - " & funcionario.CPF & " inválido.", MsgBoxStyle.Critical)
                            Exit Function
                        End If
                    End If

                    ' Unlike the employee pass, the fallback for an empty entity reads the
                    ' pensioner's own Entidade and Municipio again instead of the VerificaAudesp
                    ' pair. The codes therefore stay as the pensioner record has them.
                    If Not IsNothing(funcionario.Entidade) Then
                        folha.CodigoEntidadeFuncao = funcionario.Entidade
                    End If

                    If Not IsNothing(funcionario.Municipio) Then
                        folha.CodigoMunicipioFuncao = funcionario.Municipio
                    End If

                    If folha.CodigoEntidadeFuncao = "" Then
                        folha.CodigoEntidadeFuncao = funcionario.Entidade
                        folha.CodigoMunicipioFuncao = funcionario.Municipio
                    End If

                    ' Qualificacao must be present and between 1 and 6, and 6 also requires a
                    ' non-empty Especificar, which is copied into Outra. Example: 3 passes as is,
                    ' 7 stops the run, and 6 with Especificar '' stops the run.
                    If IsNothing(funcionario.Qualificacao) Then
                        MsgBox("Qualificação do Pensionista: " & funcionario.CODIGO & " - " & funcionario.Nome & " inválido.", MsgBoxStyle.Critical)
                        Exit Function
                    Else
                        If funcionario.Qualificacao < 1 Or funcionario.Qualificacao > 6 Then
                            MsgBox("Qualificação do Pensionista: " & funcionario.CODIGO & " - " & funcionario.Nome & " inválido.", MsgBoxStyle.Critical)
                            Exit Function
                        Else
                            If funcionario.Qualificacao = 6 Then
                                If IsNothing(funcionario.Especificar) = True Then
                                    MsgBox("Favor especificar a qualificação do Pensionista: " & funcionario.CODIGO & " - " & funcionario.Nome & " inválido.", MsgBoxStyle.Critical)
                                    Exit Function
                                Else
                                    If funcionario.Especificar = "" Then
                                        MsgBox("Favor especificar a qualificação do Pensionista: " & funcionario.CODIGO & " - " & funcionario.Nome & " inválido.", MsgBoxStyle.Critical)
                                        Exit Function
                                    Else
                                        folha.Outra = funcionario.Especificar
                                    End If
                                End If
                            End If
                            folha.Qualificacao = funcionario.Qualificacao
                        End If
                    End If

                    ' Pensioner gross amounts: the mensal-only and rescisório-only modes read from
                    ' FolhaOrdinariaBusiness, while the combined and thirteenth-salary modes read
                    ' from FolhaSuplementarBusiness.
                    If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then
                        folha.Vencimento = New FolhaSuplementarBusiness().CalculoMenResVencimentoPensionista(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then
                        folha.Vencimento = New FolhaOrdinariaBusiness().CalculoMensalVencimentoPensionista(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then
                        folha.Vencimento = New FolhaOrdinariaBusiness().CalculoRescisorioVencimentoPensionista(funcionario)
                    ElseIf decimoTerceiroCheckBox.Checked = True Then
                        folha.Vencimento = New FolhaSuplementarBusiness().CalculoDecimoTerceiroVencimentoPensionista(funcionario)
                    End If

                    ' Pensioner discounts: the combined, mensal-only and rescisório-only modes
                    ' read from FolhaOrdinariaBusiness; only the thirteenth-salary mode reads from
                    ' FolhaSuplementarBusiness.
                    If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then
                        folha.Desconto = New FolhaOrdinariaBusiness().CalculoMenResDescontoPensionista(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then
                        folha.Desconto = New FolhaOrdinariaBusiness().CalculoMensalDescontoPensionista(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then
                        folha.Desconto = New FolhaOrdinariaBusiness().CalculoRescisorioDescontoPensionista(funcionario)
                    ElseIf decimoTerceiroCheckBox.Checked = True Then
                        folha.Desconto = New FolhaSuplementarBusiness().CalculoDecimoTerceiroDescontoPensionista(funcionario)
                    End If

                    ' Same net rule as for employees: gross minus discounts, placed first in
                    ' ValorPagto.
                    folha.Liquido = folha.Vencimento - folha.Desconto
                    folha.ValorPagto = folha.Liquido
                    folha.ValorPagtoOutra = "0.00"


                    ' Same bank rules as in the employee pass. A missing record, or a non-numeric
                    ' or negative code, ends the run. Code 0 sends the net to ValorPagtoOutra with
                    ' TipoPagto 2, and a positive code gives TipoPagto 1.
                    Dim banco = New FolhaSuplementarBusiness().VerificaBanco(funcionario.Banco)
                    If banco IsNot Nothing Then

                        If Not IsNumeric(banco.COD_BANCO) Then
                            MsgBox("Favor corrigir o cadastro do Banco de pagamento do funcionario: " & funcionario.CODIGO & " - " & funcionario.Nome & " - Selecionando o banco válido.", MsgBoxStyle.Critical)
                            Return Nothing
                        Else
                            folha.Banco = funcionario.BcoPagto
                            If CInt(banco.COD_BANCO) = "000" Then
                                folha.TipoPagto = 2
                                folha.ValorPagtoOutra = folha.ValorPagto
                                folha.ValorPagto = "0.00"
                            ElseIf banco.COD_BANCO > 0 Then
                                folha.TipoPagto = 1
                            Else
                                MsgBox("Forma de pagamento não identificada, verifique banco de pagamento do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome, MsgBoxStyle.Information)
                                Return Nothing
                            End If
                        End If

                    Else
                        MsgBox("Forma de pagamento não identificada, verifique banco de pagamento do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome, MsgBoxStyle.Information)
                        Return Nothing
                    End If

                    ' Same agency and account cleanup as for employees, with the same exception on
                    ' Nothing values.
                    folha.Agencia = funcionario.Agencia.TrimStart("0"c).Replace("-", "")
                    folha.ContaCorrente = Trim(funcionario.NumeroConta.ToString().Replace(".", "").Replace("-", ""))
                    folha.ContaCorrente = folha.ContaCorrente.Replace(" ", "")
                    folha.Banco = funcionario.Banco

                    ' Pensioner items go into VerbaPensionistaList, filled by the pensioner lookup
                    ' for the selected mode.
                    If calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = True Then
                        folha.VerbaPensionistaList = New FolhaSuplementarBusiness().VerificaPensionistaMensalRescisorio(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = True And calculoRescisorioCheckBox.Checked = False Then
                        folha.VerbaPensionistaList = New FolhaSuplementarBusiness().VerificaPensionistaMensal(funcionario)
                    ElseIf calculoMensalCheckBox.Checked = False And calculoRescisorioCheckBox.Checked = True Then
                        folha.VerbaPensionistaList = New FolhaSuplementarBusiness().VerificaPensionistaRescisorio(funcionario)
                    ElseIf decimoTerceiroCheckBox.Checked = True Then
                        folha.VerbaPensionistaList = New FolhaSuplementarBusiness().VerificaPensionistaDecimoTerceiro(funcionario)
                    End If

                    ' Pensioner items are ordered by Codigo, not by ExisteItem as in the employee
                    ' pass.
                    folha.VerbaPensionistaList = folha.VerbaPensionistaList.OrderBy(Function(x) x.Codigo).ToList()


                    ' Each pensioner item goes through the same code-range, classification and
                    ' quantity checks as the employee items, and any failure stops the run.
                    For Each verbaPensionista In folha.VerbaPensionistaList
                        If verbaPensionista.ExisteItem = True Or verbaPensionista.ExisteItem = False Then
                            If IsNothing(verbaPensionista.TipoVerba) Then
                                MsgBox("Item " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & " falta preencher Tipo de Verba.", MsgBoxStyle.Information)
                                Exit Function
                            End If
                            If verbaPensionista.Codigo < 500 And Not CInt(Mid(verbaPensionista.TipoVerba, 1, 1)) = 1 Then
                                MsgBox("Tipo de Verba inválido. Item: " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & "", MsgBoxStyle.Information)
                                Exit Function
                            End If
                            If verbaPensionista.Codigo >= 500 And Not CInt(Mid(verbaPensionista.TipoVerba, 1, 1)) = 2 Then
                                MsgBox("Tipo de Verba inválido. Item: " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & "", MsgBoxStyle.Information)
                                Exit Function
                            End If
                        Else
                            MsgBox("Item " & verbaPensionista.Codigo & " não cadastrado!", MsgBoxStyle.Critical)
                            Exit Function
                        End If
                        If Now >= New Date(2020, 7, 1) Then
                            If verbaPensionista.TipoVerba = 107 Then
                                If Not verbaPensionista.CODTAB = 42 Then
                                    MsgBox("Cadastro do Item: " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verbaPensionista.TipoVerba & " - " & verbaPensionista.Descricao & ", a Classificação dever ser = 42 - Hora Extra." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbaPensionista.CODTAB = 42 Then
                                If Not verbaPensionista.TipoVerba = 107 Then
                                    MsgBox("Cadastro do Item: " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verbaPensionista.CODTAB & " - " & verbaPensionista.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 107 - Hora Extra." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbaPensionista.TipoVerba = 107 Then
                                Dim quantidadeHoras As String = dbPrincipal.FormatDecimal(verbaPensionista.Horas, 2).ToString.Replace(",", ".")
                                If quantidadeHoras = "0.00" Then
                                    MsgBox("Quantidade de Horas do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome & ", do item: " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbaPensionista.TipoVerba = 123 Then
                                If Not verbaPensionista.CODTAB = 31 And Not verbaPensionista.CODTAB = 32 And Not verbaPensionista.CODTAB = 36 And Not verbaPensionista.CODTAB = 76 And Not verbaPensionista.CODTAB = 88 Then
                                    MsgBox("Cadastro do Item: " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verbaPensionista.TipoVerba & " - " & verbaPensionista.Descricao & ", a Classificação dever ser referente a Férias. (Ex.: 31,32,36,76 ou 88)" & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbaPensionista.CODTAB = 31 Or verbaPensionista.CODTAB = 32 Or verbaPensionista.CODTAB = 36 Or verbaPensionista.CODTAB = 76 Or verbaPensionista.CODTAB = 88 Then
                                If Not verbaPensionista.TipoVerba = 123 Then
                                    MsgBox("Cadastro do Item: " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verbaPensionista.CODTAB & " - " & verbaPensionista.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 123 - Férias." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbaPensionista.TipoVerba = 123 Then
                                Dim quantidadeFerias As Integer = verbaPensionista.Horas
                                If quantidadeFerias = "0" Then
                                    MsgBox("Quantidade de Férias do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome & ", do item: " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbaPensionista.TipoVerba = 124 Then
                                If Not verbaPensionista.CODTAB = 38 And Not verbaPensionista.CODTAB = 59 Then
                                    MsgBox("Cadastro do Item: " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & " inválido. " & vbCrLf & "Para Tipo de Verba (TCE-SP) :  " & verbaPensionista.TipoVerba & " - " & verbaPensionista.Descricao & ", a Classificação dever ser referente a Licença Prêmio. (Ex.: 38 ou 59)" & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbaPensionista.CODTAB = 38 Or verbaPensionista.CODTAB = 59 Then
                                If Not verbaPensionista.TipoVerba = 124 Then
                                    MsgBox("Cadastro do Item: " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & " inválido. " & vbCrLf & "Para Classificação: " & verbaPensionista.CODTAB & " - " & verbaPensionista.DescricaoCODTAB & ", o Tipo de Verba (TCE-SP) dever ser = 124 - Licença-Prêmio Indenizada." & vbCrLf & "É necessário corrigir, no cadastro do Item para que possam ser gerados os arquivos XML de Folha Suplementar.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                            If verbaPensionista.TipoVerba = 124 Then
                                Dim quantidadeLicPremio As Integer = verbaPensionista.Horas
                                If quantidadeLicPremio = "0" Then
                                    MsgBox("Quantidade de Licença Prêmio do funcionário: " & funcionario.CODIGO & " - " & funcionario.Nome & ", do item: " & verbaPensionista.Codigo & " - " & verbaPensionista.Descricao & " inválido. " & vbCrLf & "Contate o suporte.", MsgBoxStyle.Information)
                                    Exit Function
                                End If
                            End If
                        End If
                        ' As for employees, these fields end up holding the last item's values.
                        folha.TipoVerba = verbaPensionista.TipoVerba
                        folha.Valor = verbaPensionista.Valor
                        folha.Descricao = verbaPensionista.Descricao
                    Next

                    ''Dados informados Parte B
                    folha.Codigo = funcionario.CODIGO

                    ' Movement types 10 and 6 mark the record as a pensioner with Cargo 'P' and
                    ' Apo 'A'. Other types get Pensionista 'N' and leave Cargo and Apo unset.
                    If funcionario.TIPMOVTO = "10" Or funcionario.TIPMOVTO = "6" Then
                        folha.Pensionista = "S"
                        folha.Cargo = "P"
                        folha.Apo = "A"
                    Else
                        folha.Pensionista = "N"
                    End If

                    '' inclusão dos campos que já estão exigidos!
                    folha.Status = EnumHelper.Status.Pendente
                    folha.StatusDescricao = EnumHelper.Status.Pendente.ToString
                    ' Added only when no skip jumped past this point.
                    pensionistaList.Add(folha)

' Skip target of the pensioner loop; the progress bar advances once per pensioner.
next_pensionista:
                    Application.DoEvents()
                    BarraCarregamento.EditValue += 1
                Next
            End If

            ' Employees are appended before pensioners, so they appear in that order. The same
            ' list object is both returned and kept in the field.
            FolhaGridSuplementar.AddRange(folhaList)
            FolhaGridSuplementar.AddRange(pensionistaList)

            Return FolhaGridSuplementar
        Catch ex As Exception
            ' Any exception, including failed conversions such as CInt on text, shows this message
            ' and returns Nothing. Since FolhaGridSuplementar is filled only at the end, it stays
            ' the empty list set at the start.
            MsgBox("Erro ao verificar a Folha Suplementar." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function

End Class
