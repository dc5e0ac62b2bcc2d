' Moves payroll records between import sources and the database, and shows them in the grid held
' by CadSis. Each "Ler" function fills a list through its Business class and returns the list, or
' Nothing when a step fails. The steps are LerCSV (skipped when CadSis.SemCSV is True), LerBase,
' ArrumaGrid, VerificaErro and CadSis.AtualizaGrid(True). Each "Gravar" routine takes such a list
' back and writes its Status 1 records, driving the MdiPrincipal.BarraCarregamento progress bar
' and lowering the CadSis.Total counter as it goes. After the loop it turns Status 1 into 3 and
' refreshes the grid. GravarAgentePublico and GeraCodigo use SQL on the shared CadSis.conn, and
' CarregaVariaveis loads the company and AUDESP settings into CadSis that the queries rely on.
Imports System.Data.SqlClient

''' <summary>
''' Holds no fields of its own: every method works through CadSis, MdiPrincipal and a fresh Business
''' object created for each call.
''' </summary>
Public Class dbPrincipal

    Inherits Connection

#Region "Gravar"

    ''' <summary>
    ''' Inserts each Status 1 record; records with other statuses are only counted, so the bar still
    ''' reaches its maximum. The first failed insert shows an error and leaves the sub at once: rows
    ''' already inserted stay in the database and nothing in the list is re-marked.
    ''' </summary>
    Public Sub GravarAtoNormativo(atoNormativoList As List(Of AtoNormativo))
        MdiPrincipal.BarraCarregamento.EditValue = 0
        MdiPrincipal.BarraCarregamento.Properties.Maximum = atoNormativoList.Count
        For Each registro As AtoNormativo In atoNormativoList
            Select Case registro.Status
                Case 1
                    Dim result As Boolean = New AtoNormativoBusiness().Insert(registro)
                    If result = False Then
                        MsgBox("Erro ao salvar!", vbCritical)
                        Exit Sub
                    End If
            End Select
            ' Lowered for every record, whatever its status, so CadSis.Total drops by the list's
            ' full count on a complete run.
            CadSis.Total -= 1
            MdiPrincipal.BarraCarregamento.EditValue += 1
        Next
        MsgBox("Gravado com Sucesso!", vbInformation)
        ' Runs only after the whole list was written, so a run stopped early never reaches it.
        ' AtualizaGrid(False) is called once per record, not once per run. Example: statuses 1, 2,
        ' 1 become 3, 2, 3, with three grid refreshes.
        For Each registro As AtoNormativo In atoNormativoList
            If registro.Status = 1 Then registro.Status = 3
            CadSis.AtualizaGrid(False)
        Next
    End Sub

    ''' <summary>
    ''' Same write loop as GravarAtoNormativo, with a check before each insert. The message treats a
    ''' VerificaImportacao result of 1 as the function code already existing in the payroll system,
    ''' and stops the whole run there. Records before it stay inserted and keep Status 1 in the
    ''' list.
    ''' </summary>
    Public Sub GravarFuncao(funcaoList As List(Of Funcao))
        MdiPrincipal.BarraCarregamento.EditValue = 0
        MdiPrincipal.BarraCarregamento.Properties.Maximum = funcaoList.Count
        For Each registro As Funcao In funcaoList
            Select Case registro.Status
                Case 1
                    Dim importado As Integer = New FuncaoBusiness().VerificaImportacao(registro.CodigoFuncao)
                    If importado = 1 Then
                        MsgBox("Função: " & registro.CodigoFuncao & " - " & registro.NomeFuncao & ",  já cadastrado no Sistema da Folha de Pagamento, favor verificar á função no Sistema Folha Pagamento e ver se está igual ao do Audesp, ou se Função esta cadastrada corretamente no sistema." & vbCrLf & vbCrLf &
                               "Observação: Depois que a informação estiver cadastrada corretamente no sistema da Folha de Pagamento, fazer novamente a Leitura do CSV de Função!", vbInformation)
                        Exit Sub
                    End If
                    Dim result As Boolean = New FuncaoBusiness().Insert(registro)
                    If result = False Then
                        MsgBox("Erro ao salvar!", vbCritical)
                        Exit Sub
                    End If
            End Select
            CadSis.Total -= 1
            MdiPrincipal.BarraCarregamento.EditValue += 1
        Next
        ' Shown before the statuses are changed, and only when every Status 1 record passed both
        ' the import check and the insert.
        MsgBox("Função gravada com Sucesso, favor prencher os campos obrigatórios no sistema da 'Folha de Pagamento' " & vbCrLf & vbCrLf &
               "Observação: Caminho para cadastrada a Função corretamente no sistema da Folha de Pagamento: Arquivos, Cadastro,Cargos e Funções!", vbInformation)
        For Each registro As Funcao In funcaoList
            If registro.Status = 1 Then registro.Status = 3
            CadSis.AtualizaGrid(False)
        Next
    End Sub

    ''' <summary>
    ''' Before inserting, asks VerificaChapa for the record's CPF and Chapa; a result of 0 stops the
    ''' run with the agent's name and CPF. There is no success message: the closing notice lists the
    ''' fields this import leaves for the user to fill in.
    ''' </summary>
    Public Sub GravarLotacaoAgentePublico(lotacaoAgentePublicoList As List(Of LotacaoAgentePublico))
        MdiPrincipal.BarraCarregamento.EditValue = 0
        MdiPrincipal.BarraCarregamento.Properties.Maximum = lotacaoAgentePublicoList.Count
        For Each registro As LotacaoAgentePublico In lotacaoAgentePublicoList
            Select Case registro.Status
                Case 1
                    Dim chapa As Integer = New LotacaoAgentePublicoBusiness().VerificaChapa(registro.CPF, registro.Chapa)
                    If chapa = 0 Then
                        MsgBox("Não existe chapa para o Agente Público " & registro.NomeAgente & vbCrLf &
                               "CPF: " & registro.CPF, vbCritical)
                        Exit Sub
                    End If
                    Dim result As Boolean = New LotacaoAgentePublicoBusiness().Insert(registro)
                    If result = False Then
                        MsgBox("Erro ao salvar!", vbCritical)
                        Exit Sub
                    End If
            End Select
            CadSis.Total -= 1
            MdiPrincipal.BarraCarregamento.EditValue += 1
        Next
        ' The status change and grid refresh come before the final notice here, unlike the ato and
        ' função routines, which show their message first.
        For Each registro As LotacaoAgentePublico In lotacaoAgentePublicoList
            If registro.Status = 1 Then registro.Status = 3
            CadSis.AtualizaGrid(False)
        Next
        MsgBox("Verificar no cadastro de lotação do funcionário as informações que não foram importadas como: 'Faixa Salarial e Função'", vbInformation)
    End Sub

    ''' <summary>
    ''' Resolves the cargo id from NomeCargoFuncao and the chapa from the CPF alone, writes both
    ''' into the record, then inserts. Both values are stored on the record even when they are 0 and
    ''' the run stops. Unlike the other Gravar routines, Total and the bar move only for Status 1
    ''' records: with 5 records, 2 of them Status 1, the bar ends at 2 of 5.
    ''' </summary>
    Public Sub GravarHistoricoAgentePublico(historicoAgentePublicoList As List(Of HistoricoLotacao))
        MdiPrincipal.BarraCarregamento.EditValue = 0
        MdiPrincipal.BarraCarregamento.Properties.Maximum = historicoAgentePublicoList.Count
        Dim rowhandle As Integer
        For Each registro As HistoricoLotacao In historicoAgentePublicoList
            Select Case registro.Status
                Case 1
                    Dim gravaCargo As Boolean = True
                    Dim gravaChapa As Boolean = True
                    Dim cargo = New CargoBusiness().VerificaCargo(registro.NomeCargoFuncao)
                    registro.CargoFuncao = cargo
                    If cargo = 0 Then
                        MsgBox("O Cargo " & registro.NomeCargoFuncao & " não foi encontrado!", vbCritical)
                        gravaCargo = False
                        Exit Sub
                    End If
                    Dim chapa = New HistoricoLotacaoBusiness().VerificaChapa(registro.CPF)
                    registro.Chapa = chapa
                    If chapa = 0 Then
                        MsgBox("Não existe chapa para o Agente Público " & registro.NomeAgente & vbCrLf &
                       "CPF: " & registro.CPF, vbCritical)
                        gravaChapa = False
                        Exit Sub
                    End If
                    ' Lets the form repaint and handle input between records, so the bar visibly
                    ' advances during a long run.
                    Application.DoEvents()
                    If gravaCargo = True And gravaChapa = True Then
                        Dim result As Boolean = New HistoricoLotacaoBusiness().Insert(registro)
                        ' Set as soon as an insert was attempted, before its result is checked, so
                        ' it is True even when that insert returned False.
                        CadSis.Situacao = True
                        If result = False Then
                            MsgBox("Erro ao salvar!", vbCritical)
                            Exit Sub
                        End If
                    End If
                    CadSis.Total -= 1
                    MdiPrincipal.BarraCarregamento.EditValue += 1
            End Select
        Next
        Application.DoEvents()
        ' Statuses are changed in one pass and the grid is refreshed once afterwards, not once per
        ' record as in the other Gravar routines.
        For Each registro As HistoricoLotacao In historicoAgentePublicoList
            If registro.Status = 1 Then registro.Status = 3
        Next
        CadSis.AtualizaGrid(False)
        If rowhandle = 0 Then
            MsgBox("Gravado com Sucesso!", vbInformation)
        Else
            MsgBox("Existem registros inválidos que não foram gravados!", vbInformation)
        End If

    End Sub


    ''' <summary>
    ''' Looks up each CodigoCargo first. An unknown code is inserted when its record has Status 1. A
    ''' known code, whatever the status, raises a Yes/No prompt: Yes runs Update, and No abandons
    ''' the run. Records written before that point stay written.
    ''' </summary>
    Public Sub GravarCargos(cargoList As List(Of Cargo))
        MdiPrincipal.BarraCarregamento.EditValue = 0
        MdiPrincipal.BarraCarregamento.Properties.Maximum = cargoList.Count
        For Each registro As Cargo In cargoList
            Dim result As Boolean
            Dim verificaCargo = New CargoBusiness().Verifica(registro.CodigoCargo)
            If verificaCargo = 0 Then
                Select Case registro.Status
                    Case 1
                        result = New CargoBusiness().Insert(registro)
                        If result = False Then
                            MsgBox("Erro ao salvar!", vbCritical)
                            Exit Sub
                        End If
                End Select
            Else
                ' Fires once per already-known cargo, so a list with three known codes can ask
                ' three times before finishing.
                Dim r As DialogResult = MessageBox.Show("Cargo " & registro.CodigoCargo & " - " & registro.NomeCargo & " já enviado para o AUDESP, está cadastrado incorretamente no Sistema de Folha de Pagamento como Função." & vbCrLf & vbCrLf & "Observação: Se a informação do AUDESP estiver incorreta será necessário enviar um fale conosco explicando e pedindo a remoção do cargo do arquivo, para envia-lo corretamente como Função.", "Alerta!", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If r = System.Windows.Forms.DialogResult.Yes Then
                    result = New CargoBusiness().Update(registro)
                    If result = False Then
                        MsgBox("Erro ao salvar!", vbCritical)
                        Exit Sub
                    End If
                Else
                    ' Clears the bar on refusal so the partial progress is not left on screen; no
                    ' status is changed and no success message is shown.
                    MdiPrincipal.BarraCarregamento.EditValue = 0
                    Exit Sub
                End If
            End If
            CadSis.Total -= 1
            MdiPrincipal.BarraCarregamento.EditValue += 1
        Next
        MsgBox("Gravado com Sucesso!", vbInformation)
        For Each registro As Cargo In cargoList
            If registro.Status = 1 Then registro.Status = 3
            CadSis.AtualizaGrid(False)
        Next
    End Sub


    ''' <summary>
    ''' Same insert loop as GravarAtoNormativo, but the statuses are updated before the success
    ''' message.
    ''' </summary>
    Public Sub GravarHistoricoVagas(historicoVagaList As List(Of HistoricoVaga))
        MdiPrincipal.BarraCarregamento.EditValue = 0
        MdiPrincipal.BarraCarregamento.Properties.Maximum = historicoVagaList.Count
        For Each registro As HistoricoVaga In historicoVagaList
            Select Case registro.Status
                Case 1
                    Dim result As Boolean = New HistoricoVagasBusiness().Insert(registro)
                    If result = False Then
                        MsgBox("Erro ao salvar!", vbCritical)
                        Exit Sub
                    End If
            End Select
            CadSis.Total -= 1
            MdiPrincipal.BarraCarregamento.EditValue += 1
        Next
        For Each registro As HistoricoVaga In historicoVagaList
            If registro.Status = 1 Then registro.Status = 3
            CadSis.AtualizaGrid(False)
        Next
        MsgBox("Gravado com Sucesso!", vbInformation)
    End Sub

#End Region


#Region "Ler"
    ''' <summary>
    ''' With CadSis.SemCSV True the CSV is skipped and LerBase receives an empty list; otherwise a
    ''' Nothing from LerCSV ends the read. ArrumaGrid runs before VerificaErro, so the list is
    ''' prepared for the grid even when errors then make the function return Nothing. The return
    ''' type is Object, so callers receive the list untyped.
    ''' </summary>
    Public Function HistoricoAgentePublico()
        Dim historicoAgentePublicoList As New List(Of HistoricoLotacao)
        If CadSis.SemCSV = False Then
            historicoAgentePublicoList = New HistoricoLotacaoBusiness().LerCSV()
            If historicoAgentePublicoList Is Nothing Then
                Return Nothing
            End If
        End If
        historicoAgentePublicoList = New HistoricoLotacaoBusiness().LerBase(historicoAgentePublicoList)
        If historicoAgentePublicoList Is Nothing Then
            Return Nothing
        End If
        HistoricoLotacaoBusiness.ArrumaGrid(historicoAgentePublicoList)
        Dim erro As Boolean = New HistoricoLotacaoBusiness().VerificaErro(historicoAgentePublicoList)
        If erro = False Then
            Return Nothing
        End If
        ' Refreshes the grid with a document title and two column captions; only a list that
        ' passed VerificaErro reaches here.
        CadSis.AtualizaGrid(True, "Documento de Histórico de Lotação", "Código", "Descrição")
        Return historicoAgentePublicoList
    End Function
    ''' <summary>
    ''' Same read chain, but VerificaErros runs before ArrumaGrid, so a list with errors is never
    ''' prepared for the grid. AtualizaGrid is called without a title or captions.
    ''' </summary>
    Public Function LerLotacaoAgentePublico()
        Dim lotacaoAgentePublicoList As New List(Of LotacaoAgentePublico)
        If CadSis.SemCSV = False Then
            lotacaoAgentePublicoList = New LotacaoAgentePublicoBusiness().LerCSV()
            If lotacaoAgentePublicoList Is Nothing Then
                Return Nothing
            End If
        End If
        lotacaoAgentePublicoList = New LotacaoAgentePublicoBusiness().LerBase(lotacaoAgentePublicoList)
        If lotacaoAgentePublicoList Is Nothing Then
            Return Nothing
        End If
        Dim erro As Boolean = New LotacaoAgentePublicoBusiness().VerificaErros(lotacaoAgentePublicoList)
        If erro = False Then
            Return Nothing
        End If
        LotacaoAgentePublicoBusiness.ArrumaGrid(lotacaoAgentePublicoList)
        CadSis.AtualizaGrid(True)
        Return lotacaoAgentePublicoList
    End Function

    ''' <summary>
    ''' Same chain and order as HistoricoAgentePublico, with the normative-act captions.
    ''' </summary>
    Public Function AtoNormativo()
        Dim atoNormativoList As New List(Of AtoNormativo)
        If CadSis.SemCSV = False Then
            atoNormativoList = New AtoNormativoBusiness().LerCSV()
            If atoNormativoList Is Nothing Then
                Return Nothing
            End If
        End If
        atoNormativoList = New AtoNormativoBusiness().LerBase(atoNormativoList)
        If atoNormativoList Is Nothing Then
            Return Nothing
        End If
        AtoNormativoBusiness.ArrumaGrid(atoNormativoList)
        Dim erro As Boolean = New AtoNormativoBusiness().VerificaErro(atoNormativoList)
        If erro = False Then
            Return Nothing
        End If
        CadSis.AtualizaGrid(True, "Documento de Atos Normativos", "Número / Ano", "Descrição")
        Return atoNormativoList
    End Function

    Public Sub Funcionario()
        Dim funcionarioList As New List(Of Funcionario)
        If CadSis.SemCSV = False Then
            If funcionarioList Is Nothing Then
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same chain and order as HistoricoAgentePublico, with the function captions.
    ''' </summary>
    Public Function Funcao()
        Dim funcaoList As New List(Of Funcao)
        If CadSis.SemCSV = False Then
            funcaoList = New FuncaoBusiness().LerCSV()
            If funcaoList Is Nothing Then
                Return Nothing
            End If
        End If
        funcaoList = New FuncaoBusiness().LerBase(funcaoList)
        If funcaoList Is Nothing Then
            Return Nothing
        End If
        FuncaoBusiness.ArrumaGrid(funcaoList)
        Dim erro As Boolean = New FuncaoBusiness().VerificaErro(funcaoList)
        If erro = False Then
            Return Nothing
        End If
        CadSis.AtualizaGrid(True, "Documento de Função", "Código", "Descrição")
        Return funcaoList
    End Function

    ''' <summary>
    ''' Reads only from the database, using the caller's SQL and the agruparFirmas flag; there is no
    ''' CSV step and CadSis.SemCSV is not consulted. Unlike the other readers, VerificaErro here
    ''' returns the checked list itself, or Nothing.
    ''' </summary>
    Public Function QuadroPessoal(openfiledialog1 As OpenFileDialog, sql As String, agruparFirmas As Boolean)
        Try
            Dim quadroPessoalList As New List(Of QuadroPessoal)
            quadroPessoalList = New QuadroPessoalBusiness().LerBase(sql, agruparFirmas)
            If quadroPessoalList Is Nothing Then
                ' Leaving the Try skips the Return, so the function ends with its default value,
                ' Nothing.
                Exit Try
            End If
            QuadroPessoalBusiness.ArrumaGrid(quadroPessoalList)
            quadroPessoalList = New QuadroPessoalBusiness().VerificaErro(quadroPessoalList)
            If quadroPessoalList Is Nothing Then
                Exit Try
            End If
            CadSis.AtualizaGrid(True, "Documento de Quadro Pessoal", "Código", "Descrição")
            Return quadroPessoalList
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same chain as HistoricoAgentePublico; the single-line If returns Nothing when LerBase fails.
    ''' </summary>
    Public Function Cargos()
        Dim cargoList As New List(Of Cargo)
        If CadSis.SemCSV = False Then
            cargoList = New CargoBusiness().LerCSV()
            If cargoList Is Nothing Then
                Return Nothing
            End If
        End If
        cargoList = New CargoBusiness().LerBase(cargoList)
        If cargoList Is Nothing Then Return Nothing
        CargoBusiness.ArrumaGrid(cargoList)
        Dim erro As Boolean = New CargoBusiness().VerificaErro(cargoList)
        If erro = False Then
            Return Nothing
        End If
        CadSis.AtualizaGrid(True, "Documentos de Cargo", "Código", "Descrição")
        Return cargoList
    End Function

    ''' <summary>
    ''' Same chain as HistoricoAgentePublico; erro is declared up front but only read after
    ''' VerificaErro assigns it.
    ''' </summary>
    Public Function HistoricoVagas()
        Dim historicoVagaList As New List(Of HistoricoVaga)
        Dim erro As Boolean = False
        If CadSis.SemCSV = False Then
            historicoVagaList = New HistoricoVagasBusiness().LerCSV()
            If historicoVagaList Is Nothing Then
                Return Nothing
            End If
        End If
        historicoVagaList = New HistoricoVagasBusiness().LerBase(historicoVagaList)
        If historicoVagaList Is Nothing Then
            Return Nothing
        End If
        HistoricoVagasBusiness.ArrumaGrid(historicoVagaList)
        erro = New HistoricoVagasBusiness().VerificaErro(historicoVagaList)
        If erro = False Then
            Return Nothing
        End If
        CadSis.AtualizaGrid(True, "Documento de Histórico de Vagas", "Código", "Descrição")
        Return historicoVagaList
    End Function

#End Region

#Region "Substituição de parte da Parametrização"
    ''' <summary>
    ''' Writes agents straight to AFPAI09 through CadSis.conn, not through a Business class. A
    ''' record is inserted only when its status is 1 and no row with the same CODEMP, CODFIRMA and
    ''' CPF exists. Skipped records still lower Total and advance the bar, and they are marked 3
    ''' below when their status is 1. Any exception ends the run with a single message: earlier
    ''' inserts remain and no status is changed.
    ''' </summary>
    Public Sub GravarAgentePublico(agentePublicoList As List(Of AgentePublico))
        Try
            MdiPrincipal.BarraCarregamento.EditValue = 0
            MdiPrincipal.BarraCarregamento.Properties.Maximum = agentePublicoList.Count
            For Each registro As AgentePublico In agentePublicoList
                Dim chapa As String = ""
                Dim Nome As String = registro.Nome
                Dim Cpf As String = registro.CPF
                Dim Pis As String = registro.PIS
                Dim dataNasc As String = registro.DataNascimento
                Dim sexo As String = registro.Sexo
                Dim nacRais As String = registro.Nacionalidade
                Dim instRais As String = registro.Escolaridade
                Dim SuperiorCompleto As String = registro.Especialidade
                ' Counts rows for the current company, firm and CPF; the company and firm come
                ' from CadSis as set by CarregaVariaveis.
                Dim cmd2 As New SqlCommand("Select COUNT (*) FROM AFPAI09  WHERE CODEMP = " & CadSis.CodEmp & " And CODFIRMA = " & CadSis.CodFirma & " And CPF = @CPF", CadSis.conn)
                cmd2.Parameters.Add("@CPF", SqlDbType.NVarChar).Value = Cpf
                ' The connection is opened only when closed and closed again after each command,
                ' so each query and insert runs on its own open/close cycle.
                If CadSis.conn.State = ConnectionState.Closed Then
                    CadSis.conn.Open()
                End If
                Dim contador As Integer = cmd2.ExecuteScalar()
                CadSis.conn.Close()
                If contador = 0 Then
                    Dim cmd As New SqlCommand("", CadSis.conn)
                    Select Case registro.Status
                        Case 1
                            cmd.CommandText = "INSERT INTO AFPAI09 (CODEMP,CODFIRMA,CHAPA,NOME,DTNASC,PIS,CPF,INSTRAIS ,NACRAIS,SEXO,SuperiorCompleto) VALUES (@CODEMP,@CODFIRMA,@CHAPA,@NOME,@DTNASC,@PIS,@CPF,@INSTRAIS,@NACRAIS,@SEXO,@SuperiorCompleto)"
                            ' The integer from GeraCodigo is held in a String and bound to the Int
                            ' CHAPA parameter. Example: with a highest CHAPA of 41 the new agent
                            ' gets 42.
                            chapa = GeraCodigo()
                            cmd.Parameters.Add("@CODEMP", SqlDbType.Int).Value = CadSis.CodEmp
                            cmd.Parameters.Add("@CODFIRMA", SqlDbType.Int).Value = CadSis.CodFirma
                            cmd.Parameters.Add("@CHAPA", SqlDbType.Int).Value = chapa
                            cmd.Parameters.Add("@NOME", SqlDbType.NVarChar).Value = Nome
                            cmd.Parameters.Add("@CPF", SqlDbType.NVarChar).Value = Cpf
                            cmd.Parameters.Add("@PIS", SqlDbType.NVarChar).Value = Pis
                            ' DataNascimento is a String bound as DateTime, and the nationality
                            ' text is bound as Int; both values are converted when the command
                            ' executes.
                            cmd.Parameters.Add("@DTNASC", SqlDbType.DateTime).Value = dataNasc
                            cmd.Parameters.Add("@SEXO", SqlDbType.NVarChar).Value = sexo
                            cmd.Parameters.Add("@NACRAIS", SqlDbType.Int).Value = nacRais
                            cmd.Parameters.Add("@INSTRAIS", SqlDbType.NVarChar).Value = instRais
                            cmd.Parameters.Add("@SuperiorCompleto", SqlDbType.VarChar).Value = SuperiorCompleto
                            If CadSis.conn.State = ConnectionState.Closed Then
                                CadSis.conn.Open()
                            End If
                            cmd.ExecuteNonQuery()
                            CadSis.conn.Close()
                    End Select
                End If
                CadSis.Total -= 1
                MdiPrincipal.BarraCarregamento.EditValue += 1
            Next
            For Each registro As AgentePublico In agentePublicoList
                If registro.Status = 1 Then registro.Status = 3
                CadSis.AtualizaGrid(False)
            Next
            MsgBox("Gravado com Sucesso!", vbInformation)
        Catch ex As Exception
            MsgBox("Erro ao gravar!", vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 1 for an empty AFPAI09, max(CHAPA) + 1 otherwise. An error in either query is passed
    ''' on to the caller, which stops the run. The result is typed Object and is bound to an Int
    ''' parameter by the caller.
    ''' </summary>
    Public Function GeraCodigo()
        ' The count comes first because MAX over an empty table yields NULL, and adding 1 to that
        ' would fail. Both queries read the whole table, with no CODEMP or CODFIRMA filter, so
        ' chapa numbers are shared by all firms in AFPAI09.
        Dim cmd As New SqlCommand("", CadSis.conn)
        cmd.CommandText = "Select count(*) from AFPAI09"
        If CadSis.conn.State = ConnectionState.Closed Then
            CadSis.conn.Open()
        End If
        Dim achou As Integer = cmd.ExecuteScalar
        CadSis.conn.Close()
        If achou > 0 Then
            cmd.CommandText = "select max(CHAPA) from AFPAI09"
            If CadSis.conn.State = ConnectionState.Closed Then
                CadSis.conn.Open()
            End If
            Dim max As Integer = cmd.ExecuteScalar() + 1
            Return max
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Same chain as LerLotacaoAgentePublico's source steps, but ArrumaGrid runs before
    ''' VerificaErros, as in HistoricoAgentePublico. It shows the agent captions.
    ''' </summary>
    Public Function LerAgentePublico()
        Dim agentePublicoList As New List(Of AgentePublico)
        If CadSis.SemCSV = False Then
            agentePublicoList = New AgentePublicoBusiness().LerCSV()
            If agentePublicoList Is Nothing Then
                Return Nothing
            End If
        End If
        agentePublicoList = New AgentePublicoBusiness().LerBase(agentePublicoList)
        If agentePublicoList Is Nothing Then
            Return Nothing
        End If
        AgentePublicoBusiness.ArrumaGrid(agentePublicoList)
        Dim erro As Boolean = New AgentePublicoBusiness().VerificaErros(agentePublicoList)
        If erro = False Then
            Return Nothing
        End If
        CadSis.AtualizaGrid(True, "Documento de Agente Público", "Código / CPF", "Descrição")
        Return agentePublicoList
    End Function
#End Region
    ''' <summary>
    ''' Builds a one-element list of payroll summary totals. Only the FGTS query receives the
    ''' caller's SQL; the four political and non-political totals are fetched without arguments.
    ''' Each Nothing becomes a zero with four decimals.
    ''' </summary>
    Public Function ResumoFolhaOrdinaria(sql As String)
        Application.DoEvents()
        Dim resumoFolha As New ResumoFolhaOrdinaria
        Dim resumoFolhaOrdinariaList As New List(Of ResumoFolhaOrdinaria)
        Dim valorFGTS As String = New ResumoFolhaOrdinariaBusiness().ValorFGTS(sql)
        If valorFGTS Is Nothing Then
            ' The FGTS default goes through FormatNumber and so follows the current culture's
            ' decimal separator; the four defaults below are fixed text.
            valorFGTS = FormatNumber(0, 4)
        End If
        resumoFolha.ValorFGTS = valorFGTS

        Dim valorGeralPolitico As String = New ResumoFolhaOrdinariaBusiness().ValorGeralPolitico()
        If valorGeralPolitico Is Nothing Then
            valorGeralPolitico = "0.0000"
        End If
        resumoFolha.ValorGeralPolitico = valorGeralPolitico

        Dim valorProprioPolitico As String = New ResumoFolhaOrdinariaBusiness().ValorProprioPolitico()
        If valorProprioPolitico Is Nothing Then
            valorProprioPolitico = "0.0000"
        End If
        resumoFolha.ValorProprioPolitico = valorProprioPolitico

        Dim valorGeralNaoPolitico As String = New ResumoFolhaOrdinariaBusiness().ValorGeralNaoPolitico()
        If valorGeralNaoPolitico Is Nothing Then
            valorGeralNaoPolitico = "0.0000"
        End If
        resumoFolha.ValorGeralNaoPolitico = valorGeralNaoPolitico

        Dim valorProprioNaoPolitico As String = New ResumoFolhaOrdinariaBusiness().ValorProprioNaoPolitico()
        If valorProprioNaoPolitico Is Nothing Then
            valorProprioNaoPolitico = "0.0000"
        End If

        resumoFolha.ValorProprioNaoPolitico = valorProprioNaoPolitico
        ' A new summary always starts as Pendente, with the enum member's name used as its
        ' description.
        resumoFolha.Status = EnumHelper.Status.Pendente
        resumoFolha.StatusDescricao = EnumHelper.Status.Pendente.ToString
        resumoFolhaOrdinariaList.Add(resumoFolha)
        ResumoFolhaOrdinariaBusiness.ArrumaGrid(resumoFolhaOrdinariaList)
        ' Refreshes the grid without a title or captions, as LerLotacaoAgentePublico does.
        CadSis.AtualizaGrid(True)
        Return resumoFolhaOrdinariaList
    End Function


    ''' <summary>
    ''' Builds one summary per calculation type that VerificaTipoCalculo returns, passing each
    ''' type's IdTipoCalculo and MOVTO to every total query. A Nothing from VerificaTipoCalculo
    ''' yields an empty list, not Nothing. The grid is not touched here.
    ''' </summary>
    Public Function RelatorioResumoFolhaOrdinaria()
        Dim resumoFolhaOrdinariaList As New List(Of ResumoFolhaOrdinaria)
        Dim resumoFolha As New ResumoFolhaOrdinaria
        Dim verificaCalculo = New MovimentoBusiness().VerificaTipoCalculo()
        If verificaCalculo IsNot Nothing Then
            For Each registro In verificaCalculo
                Dim valorFGTS As String = New ResumoFolhaOrdinariaBusiness().ValorFGTSRelatorio(registro.IdTipoCalculo, registro.MOVTO)
                If valorFGTS Is Nothing Then
                    valorFGTS = FormatNumber(0, 4)
                End If
                resumoFolha.ValorFGTS = valorFGTS

                Dim valorGeralPolitico As String = New ResumoFolhaOrdinariaBusiness().ValorGeralPoliticoRelatorio(registro.IdTipoCalculo, registro.MOVTO)
                If valorGeralPolitico Is Nothing Then
                    valorGeralPolitico = "0.0000"
                End If
                resumoFolha.ValorGeralPolitico = valorGeralPolitico

                Dim valorProprioPolitico As String = New ResumoFolhaOrdinariaBusiness().ValorProprioPoliticoRelatorio(registro.IdTipoCalculo, registro.MOVTO)
                If valorProprioPolitico Is Nothing Then
                    valorProprioPolitico = "0.0000"
                End If
                resumoFolha.ValorProprioPolitico = valorProprioPolitico

                Dim valorGeralNaoPolitico As String = New ResumoFolhaOrdinariaBusiness().ValorGeralNaoPoliticoRelatorio(registro.IdTipoCalculo, registro.MOVTO)
                If valorGeralNaoPolitico Is Nothing Then
                    valorGeralNaoPolitico = "0.0000"
                End If
                resumoFolha.ValorGeralNaoPolitico = valorGeralNaoPolitico

                Dim valorProprioNaoPolitico As String = New ResumoFolhaOrdinariaBusiness().ValorProprioNaoPoliticoRelatorio(registro.IdTipoCalculo, registro.MOVTO)
                If valorProprioNaoPolitico Is Nothing Then
                    valorProprioNaoPolitico = "0.0000"
                End If

                resumoFolha.ValorProprioNaoPolitico = valorProprioNaoPolitico
                resumoFolha.Descricao = registro.Descricao
                resumoFolha.TipoCalculo = registro.IdTipoCalculo
                resumoFolha.Movto = registro.MOVTO
                resumoFolha.Status = EnumHelper.Status.Pendente
                resumoFolha.StatusDescricao = EnumHelper.Status.Pendente.ToString
                resumoFolhaOrdinariaList.Add(resumoFolha)
                ' A fresh object for the next pass keeps each list entry distinct; reusing one
                ' instance would make every entry show the last type's values.
                resumoFolha = New ResumoFolhaOrdinaria()
            Next
        End If
        Return resumoFolhaOrdinariaList
    End Function


    ''' <summary>
    ''' Uses its own connection from Connection().SqlConn, disposed by Using, rather than the shared
    ''' CadSis.conn.
    ''' </summary>
    Public Sub CarregaVariaveis()
        Try
            Using conn As SqlConnection = New Connection().SqlConn
                ' CadSis.Ano, Mes and CodFirma must be set beforehand. With no matching row
                ' FirstOrDefault gives Nothing, the first member access throws, and only the
                ' message is shown. Values assigned before the failing member stay in CadSis.
                ' CaminhoXSD is added to older tables first, as AudespForm does.
                Call New AudespBusiness().AlteraTableTbAudesp()
                ' Joins the firm row for the chosen year and month to its AUDESP settings and
                ' keeps only the first match; the untyped Dapper row is read by member name below.
                Dim vars = Dapper.SqlMapper.Query(conn, "select a2.codemp, a2.codfirma, a2.nomfirma, a.codigo, a.cadastroentidade as entidade,a.nomeEntidade,a.tipoEntidade, a.geraFirma, a.GeraFirmaVerba, a.caminhoXSD from afpai02 a2 inner join tbaudesp a on a2.codemp = a.codemp and a2.codfirma = a.codfirma where a2.ano = @ano and a2.mes = @mes and a2.codfirma = @firma", New With {.ano = CadSis.Ano, .mes = CadSis.Mes, .firma = CadSis.CodFirma}).FirstOrDefault()
                CadSis.CodEmp = vars.codemp
                ' Overwritten with the value from the row, which matches the firm filter used in
                ' the query.
                CadSis.CodFirma = vars.codfirma
                CadSis.CodMunicipio = vars.codigo
                CadSis.CodEntidade = vars.entidade
                CadSis.NomeEntidade = vars.nomeEntidade
                CadSis.TipoEntidade = vars.tipoEntidade
                CadSis.CaminhoXSD = vars.caminhoXSD
                CadSis.GeraFirma = vars.geraFirma
                CadSis.GeraFirmaVerba = vars.GeraFirmaVerba
            End Using
        Catch ex As Exception
            MsgBox("Erro ao verificar dados do AUDESP, favor conferir a parametrização!", vbCritical)
        End Try
    End Sub
    ''' <summary>
    ''' Tidies a comma-decimal string before FormatNumber. An empty side of the comma is filled:
    ''' ",5" becomes "0,5", and "12," with 2 places becomes "12,00". An empty string becomes "0".
    ''' Only the text before and after the first comma is kept. The result follows the current
    ''' culture. Any conversion error shows a message and returns an empty string.
    ''' </summary>
    Public Shared Function FormatDecimal(ByVal text As String, Optional casasDecimais As Integer = 2)
        Try
            If InStr(text, ",") > 0 Then
                Dim parts() = Split(text, ",")
                If parts(0).Length = 0 Then parts(0) = "0"
                If parts(1).Length = 0 Then parts(1) = parts(1).PadRight(casasDecimais, "0")
                text = parts(0) & "," & parts(1)
            Else
                If text = "" Then text = "0"
            End If
            text = FormatNumber(text, casasDecimais)
            Return text
        Catch ex As Exception
            MsgBox("Erro ao formatar decimal!", vbCritical)
            Return ""
        End Try
    End Function
End Class
