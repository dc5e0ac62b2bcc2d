' Builds the list of remuneration rows for political office holders and exposes it through the
' form's RemuneracaoGrid field. It first reads the entity type from VerificaAudesp, which picks
' one of three paths (municipal executive, municipal chamber, or the entity whose officials are
' cargo 6 or 7). Each path checks that the table-27 absence item exists and that the office
' holders are complete, then loads its officials through RemuneracaoAgentePoliticosBusiness. For
' each official, the payroll entries of every month are folded into gross, other deductions,
' absence deductions and net, giving 14 rows per person (months 1 to 12, then periods 13 and 14).
' Each failed check and any exception show a MsgBox and return Nothing; the progress bar
' BarraCarregamento advances once per official.
Imports Dapper
Imports System.Linq.Expressions

Partial Public Class MdiPrincipal
    Inherits Form

#Region "Remuneração"
    ''' <summary>
    ''' Returns RemuneracaoGrid after filling it, or Nothing when a validation stops the run or an
    ''' exception is caught. Each query goes through a new RemuneracaoAgentePoliticosBusiness
    ''' instance, and all messages are shown here rather than returned to the caller.
    ''' </summary>
    Public Function VerificaRemuneracao() As List(Of RemuneracaoAgentePoliticos)
        Try


            Dim TipoEntidade As String

            TipoEntidade = ""
            ' audesp can be Nothing. In that case TipoEntidade stays an empty string and none of the
            ' entity-type branches match.
            Dim audesp = New RemuneracaoAgentePoliticosBusiness().VerificaAudesp()
            If audesp IsNot Nothing Then
                TipoEntidade = audesp.TipoEntidade
            End If

            ' Starts empty so the lista.Count test further down finds zero rows when no
            ' entity-type branch assigns a list.
            Dim lista As New List(Of Funcionario)

            ' TipoEntidade is text compared with numbers, so VB converts it to a number for each
            ' test. A value of 1 selects the path that checks Prefeito, Vice-Prefeito and
            ' Secretário Municipal.
            If TipoEntidade = 1 Then
                Dim item = New RemuneracaoAgentePoliticosBusiness().VerificaItem()
                ' Every path needs at least one item set up with table code 27, because the
                ' monthly totals put deductions with CODTAB 27 into DeducoesFaltas.
                If item.Count = 0 Then MsgBox("Não foi encontrado nenhum item parametrizado com código de tabela 27 - Faltas, se já existe apenas redefina o código da tabela!", MsgBoxStyle.Information) : Return Nothing
                Dim agentes = New RemuneracaoAgentePoliticosBusiness().CargoPolitico1()
                ' codigos collects the codigo of every agent found, so the message can tell the
                ' user which records to fix.
                Dim codigos As String = ""
                For Each agente In agentes
                    codigos = codigos & agente.codigo & ", "
                Next
                ' Mid keeps everything except the last two characters, which removes the trailing
                ' ", ". For example, codes 12 and 45 build "12, 45, ", which becomes
                ' "Funcionários: 12, 45".
                If codigos <> "" Then codigos = "Funcionários: " + Mid(codigos, 1, Len(codigos) - 2)
                ' Exactly one Prefeito is required: zero or two or more agents end the run with
                ' Nothing.
                If agentes.Count <> 1 Then MsgBox("Foram encontrados " & agentes.Count & " agentes com o cargo político 1 - Prefeito Municipal, selecione 1 (um) agente! " & codigos & ".", MsgBoxStyle.Information) : Return Nothing
                agentes = New RemuneracaoAgentePoliticosBusiness().CargoPolitico2()

                codigos = ""
                For Each agente In agentes
                    codigos = codigos & agente.codigo & ", "
                Next
                If codigos <> "" Then codigos = "Funcionários: " + Mid(codigos, 1, Len(codigos) - 2)
                ' The Vice-Prefeito is optional, but only after the user confirms it. Zero agents
                ' asks the question and stops only on No. Two or more always stop. Exactly one
                ' goes on with no prompt.
                If agentes.Count <> 1 Then
                    If agentes.Count = 0 Then
                        If MsgBox("Confirma que a entidade não possui VICE-PREFEITO?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                            MsgBox("Foram encontrados " & agentes.Count & " agentes com o cargo político 2 - Vice-Prefeito, selecione 1 (um) agente! " & codigos & "", MsgBoxStyle.Information) : Return Nothing
                        End If
                    Else
                        MsgBox("Foram encontrados " & agentes.Count & " agentes com o cargo político 2 - Vice-Prefeito, selecione 1 (um) agente! " & codigos & "", MsgBoxStyle.Information) : Return Nothing
                    End If

                End If

                agentes = New RemuneracaoAgentePoliticosBusiness().CargoPolitico3()
                ' A missing Secretário is only reported: the run goes on after the message.
                If agentes.Count = 0 Then MsgBox("Não foi encontrado nenhum agente com o cargo político 3 - Secretário Municipal!", MsgBoxStyle.Information)
                ' The officials returned here drive the monthly loop below, and each one becomes
                ' 14 rows.
                lista = New RemuneracaoAgentePoliticosBusiness().Prefeitura()

            ElseIf TipoEntidade = 2 Then
                Dim item = New RemuneracaoAgentePoliticosBusiness().VerificaItem()
                ' Exit Function leaves the function's implicit return value unassigned, so the
                ' caller gets Nothing, the same as Return Nothing in the first branch.
                If item.Count = 0 Then MsgBox("Não foi encontrado nenhum item parametrizado com código de tabela 27 - Faltas, se já existe apenas redefina o código da tabela!", MsgBoxStyle.Information) : Exit Function
                Dim agentes = New RemuneracaoAgentePoliticosBusiness().CargoPolitico4()
                ' Entity type 2 needs exactly one Presidente da Câmara, or the run stops.
                If agentes.Count <> 1 Then MsgBox("Foram encontrados " & agentes.Count & " agentes com o cargo político 4 - Presidente da Câmara Municipal, selecione 1 (um)!", MsgBoxStyle.Information) : Exit Function

                agentes = New RemuneracaoAgentePoliticosBusiness().CargoPolitico5()
                Dim codigos As String = ""
                For Each agente In agentes
                    codigos = codigos & agente.codigo & ", "
                Next
                If codigos <> "" Then codigos = "Funcionários: " + Mid(codigos, 1, Len(codigos) - 2)
                ' The chamber must have exactly 8 vereadores. A different count stops the run
                ' unless CadSis.CodEmp is 33. In that case the count is only shown and processing
                ' continues.
                If agentes.Count <> 8 Then
                    If CadSis.CodEmp = 33 Then
                        MsgBox("Foram encontrados " & agentes.Count & " agentes com o cargo político 5 - Vereador.", MsgBoxStyle.Information)

                    Else
                        MsgBox("Foram encontrados " & agentes.Count & " agentes com o cargo político 5 - Vereador, selecione os 8 (oito) vereadores, conforme dispõe o Art. 29, inciso IV, alínea a) da CF/88, para municípios de até 15.000 (quinze mil) habitantes! " & vbCrLf & codigos, MsgBoxStyle.Information)
                        Exit Function

                    End If

                End If

                ' Loads the chamber's officials, which then go through the same monthly
                ' aggregation.
                lista = New RemuneracaoAgentePoliticosBusiness().Camara()
            ElseIf TipoEntidade = 3 Then
                Dim item = New RemuneracaoAgentePoliticosBusiness().VerificaItem()
                If item.Count = 0 Then MsgBox("Não foi encontrado nenhum item parametrizado com código de tabela 27 - Faltas, se já existe apenas redefina o código da tabela!", MsgBoxStyle.Information) : Exit Function

                Dim agentes = New RemuneracaoAgentePoliticosBusiness().CargoPolitico7()
                ' Entity type 3 needs exactly one dirigente returned by CargoPolitico7, or the run
                ' stops.
                If agentes.Count <> 1 Then MsgBox("Foram encontrados " & agentes.Count & " agentes com o cargo político 6 ou 7 - Dirigente, selecione o 1 (um) dirigente!", MsgBoxStyle.Information) : Exit Function

                lista = New RemuneracaoAgentePoliticosBusiness().Iprem()
            End If

            ' With no officials nothing is rebuilt, so the Return below gives back whatever
            ' RemuneracaoGrid already held.
            If lista.Count > 0 Then

                ' The bar counts officials, not rows. It runs from 0 to lista.Count and takes one
                ' step per official at the end of the loop.
                BarraCarregamento.EditValue = 0
                BarraCarregamento.Properties.Maximum = lista.Count

                Dim remuneracaoList As New List(Of RemuneracaoAgentePoliticos)
                ' A single working instance is filled for each month and then replaced after it is
                ' added. The first official of the loop uses this instance, and every later one
                ' uses the fresh instance left by the previous official's period 14.
                Dim [rem] As New RemuneracaoAgentePoliticos

                For Each func In lista
                    ' Cargo keeps only the first two characters of CargoPolitico. Each month sets
                    ' it again below because every month uses a new instance.
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)

                    ' Only resignation reasons starting with "01" or "02" are kept. This is set
                    ' once per official, so only the month-1 row carries Motivo, and months 2 to
                    ' 14 keep the value a new RemuneracaoAgentePoliticos starts with.
                    If Mid(func.MotivoRenuncia, 1, 2) = "01" Or Mid(func.MotivoRenuncia, 1, 2) = "02" Then
                        [rem].Motivo = Mid(func.MotivoRenuncia, 1, 2)
                    Else
                        [rem].Motivo = ""
                    End If

                    ' Busca_Valores returns the payroll entries of this official for the given
                    ' month. The same fold then runs for months 1 to 12.
                    Dim f1 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 1)
                    [rem].Mes = 1
                    For Each f In f1
                        ' Entries are sorted by CODVENDES and CODTAB. Codes below 500 add to
                        ' gross. Codes of 500 or more add to DeducoesFaltas when CODTAB is 27, and
                        ' to OutrasDeducoes otherwise. For example, entries (100, 1500), (510,
                        ' table 3, 200) and (520, table 27, 50) give gross 1500, other 200 and
                        ' absences 50.
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        ' Net is recomputed after every entry, so it ends up as gross minus both
                        ' deduction totals: 1500 - 200 - 50 = 1250 in the example above. A month
                        ' with no entries never enters the loop and keeps the starting values of a
                        ' new instance.
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    ' CPF and Cargo are copied onto each month's row so every row can be read
                    ' without the official it came from.
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    ' remuneracaoList holds references, so a fresh instance must be created after each
                    ' Add; reusing the old one would make every stored month point at the same
                    ' totals.
                    [rem] = New RemuneracaoAgentePoliticos

                    ' Month 2 repeats the month-1 steps on a new instance, and months 3 to 12
                    ' follow the same pattern with their month number passed to Busca_Valores.
                    Dim f2 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 2)
                    [rem].Mes = 2
                    For Each f In f2
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    Dim f3 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 3)
                    [rem].Mes = 3
                    For Each f In f3
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    Dim f4 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 4)
                    [rem].Mes = 4
                    For Each f In f4
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    Dim f5 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 5)
                    [rem].Mes = 5
                    For Each f In f5
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    Dim f6 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 6)
                    [rem].Mes = 6
                    For Each f In f6
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    Dim f7 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 7)
                    [rem].Mes = 7
                    For Each f In f7
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    Dim f8 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 8)
                    [rem].Mes = 8
                    For Each f In f8
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    Dim f9 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 9)
                    [rem].Mes = 9
                    For Each f In f9
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    Dim f10 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 10)
                    [rem].Mes = 10
                    For Each f In f10
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    Dim f11 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 11)
                    [rem].Mes = 11
                    For Each f In f11
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    Dim f12 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores(func.CODIGO, 12)
                    [rem].Mes = 12
                    For Each f In f12
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    ' Period 13 has its own query, Busca_Valores_13, but its entries are sorted
                    ' into gross and deductions by the same CODVENDES and CODTAB rules.
                    Dim f13 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores_13(func.CODIGO)
                    [rem].Mes = 13
                    For Each f In f13
                        If f.CODVENDES < 500 Then [rem].RemuneracaoBruta = [rem].RemuneracaoBruta + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB <> 27 Then [rem].OutrasDeducoes = [rem].OutrasDeducoes + f.VALVENDES
                        If f.CODVENDES >= 500 And f.CODTAB = 27 Then [rem].DeducoesFaltas = [rem].DeducoesFaltas + f.VALVENDES
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta - [rem].OutrasDeducoes - [rem].DeducoesFaltas
                    Next
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos

                    ' Period 14 comes as one value instead of a list of entries, and it is tested
                    ' against Nothing before use.
                    Dim f14 = New RemuneracaoAgentePoliticosBusiness().Busca_Valores_14(func.CODIGO)
                    [rem].Mes = 14
                    ' When a value exists, it becomes the gross amount with both deductions forced
                    ' to 0, so net equals gross. When it is Nothing, the row is still added with
                    ' the starting values of a new instance, keeping 14 rows per official.
                    If f14 IsNot Nothing Then
                        [rem].RemuneracaoBruta += f14
                        [rem].OutrasDeducoes = 0
                        [rem].DeducoesFaltas = 0
                        [rem].RemuneracaoLiquida = [rem].RemuneracaoBruta
                    End If
                    [rem].Cargo = Mid(func.CargoPolitico, 1, 2)
                    [rem].CPF = func.CPF
                    remuneracaoList.Add([rem])
                    [rem] = New RemuneracaoAgentePoliticos
                    ' The grid is rebuilt from remuneracaoList after each official, so once the loop ends
                    ' it holds 14 rows per official. For example, 9 officials give 126 rows.
                    RemuneracaoGrid = New List(Of RemuneracaoAgentePoliticos)
                    RemuneracaoGrid.AddRange(remuneracaoList)
                    ' One step per official, matching the Maximum set to lista.Count before the
                    ' loop.
                    BarraCarregamento.EditValue += 1
                Next
            End If
            ' The same list instance assigned inside the loop is returned, so the caller and the
            ' form field share it.
            Return RemuneracaoGrid
        Catch ex As Exception
            ' Any exception from the queries or the loop ends up here. The user sees the message
            ' text and the caller gets Nothing, the same as when a validation fails.
            MsgBox("Erro ao verificar a Remuneração dos Agentes Políticos." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function
#End Region
End Class
