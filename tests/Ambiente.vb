Imports System.Data.SqlClient
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What every test starts from: the program connected, as at its start, to the SQL Server
''' stand-in that test.sh starts on a fresh database (port in GERAXML_PORTA), for the month
''' 12/2024 of firm 1, and every dialog the program opens closed by itself.
''' </summary>
Public Module Ambiente

    Public Const AnoTeste As Integer = 2024
    Public Const MesTeste As Integer = 12

    ''' <summary>The entity's name in the sample database (stubs/SqlServer/Exemplo.sql).</summary>
    Public Const Entidade As String = "PREFEITURA MUNICIPAL DE VILA NOVA"

    ''' <summary>The text of each message (MsgBox) the program showed, in order.</summary>
    Public Mensagens As New List(Of String)

    Private fechador As Thread

    ''' <summary>The main form the program's code works on (its default instance).</summary>
    Public ReadOnly Property Tela As MdiPrincipal
        Get
            Return GeraXML.My.MyProject.Forms.MdiPrincipal
        End Get
    End Property

    ''' <summary>Clicks the control as the user does.</summary>
    Public Sub Clica(controle As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(controle, {EventArgs.Empty})
    End Sub

    ''' <summary>Clicks the mode's menu element as the user does.</summary>
    Public Sub Menu(elemento As String)
        GetType(MdiPrincipal).GetMethod(elemento & "_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Tela, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>Inválidos/Inconsistentes/Pendentes/Enviados as the labels show them (in the history tab of modes 3 and 5, its own labels).</summary>
    Public Function Contadores() As String
        With Tela
            If (CadSis.Modo = 3 Or CadSis.Modo = 5) And CadSis.SubModo = 2 Then Return String.Join("/", .lblInvalidosHistorico.Text, .lblInconsistentesHistorico.Text, .lblPendentesHistorico.Text, .lblEnviadoHistorico.Text)
            Return String.Join("/", .lblInvalidos.Text, .lblInconsistentes.Text, .lblPendentes.Text, .lblEnviados.Text)
        End With
    End Function

    ''' <summary>
    ''' Saves the settings FrmConfiguracao would save, connects through CadSis.CONECTA_SQL, puts
    ''' the firm's month into AFPAI02 when absent and loads the entity's parameters.
    ''' </summary>
    Public Sub Prepara()
        If fechador Is Nothing Then
            fechador = New Thread(AddressOf FechaDialogos) With {.IsBackground = True}
            fechador.Start()
        End If
        SaveSetting("GeraXML", "CONFIG", "IP", "127.0.0.1," & Environment.GetEnvironmentVariable("GERAXML_PORTA"))
        SaveSetting("GeraXML", "CONFIG", "BANCO", "Folha")
        SaveSetting("GeraXML", "CONFIG", "USUARIO", "sa")
        SaveSetting("GeraXML", "CONFIG", "SENHA", "sa")
        Assert.Equal("OK", CadSis.CONECTA_SQL())
        CadSis.Ano = AnoTeste
        CadSis.Mes = MesTeste
        CadSis.CodFirma = 1
        CadSis.Movimento = 1
        CadSis.USUARIO = "teste"
        CadSis.CaminhoB = IO.Path.Combine(IO.Path.GetTempPath(), "GeraXML")
        If Escalar("SELECT COUNT(*) FROM AFPAI02 WHERE ANO = @ano AND MES = @mes AND CODFIRMA = 1", New With {.ano = AnoTeste, .mes = MesTeste}) = 0 Then
            Executa("INSERT INTO AFPAI02 (CODEMP, CODFIRMA, ANO, MES, NOMFIRMA) VALUES (1, 1, @ano, @mes, 'PREFEITURA DE TESTE')", New With {.ano = AnoTeste, .mes = MesTeste})
        End If
        Mensagens.Clear()
        Call New dbPrincipal().CarregaVariaveis()
    End Sub

    ''' <summary>Runs a statement on the payroll database, as the program does, through SqlClient.</summary>
    Public Function Executa(sql As String, Optional parametros As Object = Nothing) As Integer
        Using banco As New SqlConnection(CadSis.StringConexao)
            Return Dapper.SqlMapper.Execute(banco, sql, parametros)
        End Using
    End Function

    Public Function Escalar(sql As String, Optional parametros As Object = Nothing) As Object
        Using banco As New SqlConnection(CadSis.StringConexao)
            Return Dapper.SqlMapper.ExecuteScalar(banco, sql, parametros)
        End Using
    End Function

    ''' <summary>A CSV file made like the court's, with the given lines, in a new temporary file.</summary>
    Public Function CriaCSV(ParamArray linhas() As String) As String
        Dim arquivo As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(arquivo, linhas, System.Text.Encoding.Default)
        Return arquivo
    End Function

    ''' <summary>Chooses a CSV with these lines as OpenFileDialog1 would, with the bar sized to its lines.</summary>
    Public Sub EscolheCSV(ParamArray linhas() As String)
        Tela.OpenFileDialog1.FileName = CriaCSV(linhas)
        Tela.BarraCarregamento.Properties.Maximum = linhas.Length
        Tela.BarraCarregamento.EditValue = 0
    End Sub

    ''' <summary>
    ''' Closes, from a thread of its own, every modal window the program opens (MsgBox, InputBox,
    ''' the exit flyout), keeping the text of each message.
    ''' </summary>
    Private Sub FechaDialogos()
        Dim campoTexto = GetType(MessageBox).GetNestedType("MessageBoxForm", Reflection.BindingFlags.NonPublic).GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Do
            Thread.Sleep(100)
            Try
                For Each janela As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If janela.Modal AndAlso janela.IsHandleCreated AndAlso Not "fechando".Equals(janela.Tag) Then
                        janela.Tag = "fechando"
                        If campoTexto.DeclaringType.IsInstanceOfType(janela) Then
                            SyncLock Mensagens
                                Mensagens.Add(CStr(campoTexto.GetValue(janela)))
                            End SyncLock
                        End If
                        janela.BeginInvoke(New MethodInvoker(AddressOf janela.Close))
                    End If
                Next
            Catch ex As InvalidOperationException
            End Try
        Loop
    End Sub

End Module
