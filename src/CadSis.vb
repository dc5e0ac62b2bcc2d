Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Schema

''' <summary>
''' Session values shared by every screen and business class, and the routines the main form runs
''' at start (command line, connection, INI file) or every reader and XML generator calls.
''' </summary>
Public Module CadSis

    Public Modo As Integer
    Public SubModo As Integer
    Public SemCSV As Boolean
    Public FecharPrograma As Boolean

    Public CodEmp As Integer
    Public CodFirma As Integer
    Public Ano As Integer
    Public Mes As Integer
    Public Movimento As Integer
    Public USUARIO As String

    Public CodMunicipio As String
    Public CodEntidade As String
    Public NomeEntidade As String
    Public TipoEntidade As Integer
    Public CaminhoXSD As String
    Public GeraFirma As Integer
    Public GeraFirmaVerba As Integer
    Public CaminhoB As String

    Public Total As Integer
    Public Situacao As Boolean
    Public dtErro As New DataTable
    Public dtInconsistentes As New DataTable

    ''' <summary>
    ''' Heading and column captions of the document of the last read, kept by AtualizaGrid(True).
    ''' </summary>
    Public Titulo As String
    Public Coluna1 As String
    Public Coluna2 As String

    Public StringConexao As String
    Public conn As SqlConnection

    ''' <summary>
    ''' The payroll system starts the program as: GeraXML.exe ANO MES FIRMA MOVIMENTO USUARIO.
    ''' Missing arguments leave the value as it was.
    ''' </summary>
    Public Sub GetCommandLineArgs()
        Dim args = My.Application.CommandLineArgs
        If args.Count > 0 Then Ano = CInt(args(0))
        If args.Count > 1 Then Mes = CInt(args(1))
        If args.Count > 2 Then CodFirma = CInt(args(2))
        If args.Count > 3 Then Movimento = CInt(args(3))
        If args.Count > 4 Then USUARIO = args(4)
    End Sub

    ''' <summary>
    ''' Builds the connection from the settings FrmConfiguracao saves. Returns "CONFIG" when no server
    ''' is set, "ERRADO" when the connection fails and "OK" otherwise.
    ''' </summary>
    Public Function CONECTA_SQL() As String
        Dim servidor As String = GetSetting("GeraXML", "CONFIG", "IP", "")
        If servidor = "" Then Return "CONFIG"
        StringConexao = "Data Source=" & servidor & ";Initial Catalog=" & GetSetting("GeraXML", "CONFIG", "BANCO", "") &
            ";User ID=" & GetSetting("GeraXML", "CONFIG", "USUARIO", "") & ";Password=" & SenhaSalva()
        Try
            conn = New SqlConnection(StringConexao)
            conn.Open()
            conn.Close()
            Return "OK"
        Catch ex As Exception
            Return "ERRADO"
        End Try
    End Function

    ''' <summary>
    ''' The password FrmConfiguracao saves protected for this user (ProtectedData). A password
    ''' saved in plain text by an earlier version is used as it is.
    ''' </summary>
    Private Function SenhaSalva() As String
        Dim senha As String = GetSetting("GeraXML", "CONFIG", "SENHA", "")
        Try
            Return System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(senha), Nothing, DataProtectionScope.CurrentUser))
        Catch ex As Exception
            Return senha
        End Try
    End Function

    ''' <summary>
    ''' Returns the value of the chave's ocorrencia-th line "chave=valor" in the INI file, or padrao
    ''' when the file or the key is missing.
    ''' </summary>
    Public Function LeArquivoINI(arquivo As String, chave As String, ocorrencia As Integer, padrao As String) As String
        If Not File.Exists(arquivo) Then Return padrao
        For Each linha As String In File.ReadAllLines(arquivo, System.Text.Encoding.Default)
            Dim partes() As String = linha.Split(New Char() {"="c}, 2)
            If partes.Length = 2 AndAlso partes(0).Trim.ToUpper = chave.ToUpper Then
                ocorrencia -= 1
                If ocorrencia = 0 Then Return partes(1).Trim
            End If
        Next
        Return padrao
    End Function

    Public Sub VerificaCaminho(caminho As String)
        If Not Directory.Exists(caminho) Then Directory.CreateDirectory(caminho)
    End Sub

    ''' <summary>
    ''' Validates the XML file against the XSD. Nothing (equal to "") when valid, otherwise the
    ''' message listing the errors.
    ''' </summary>
    Public Function ValidaXML(arquivoXml As String, arquivoXsd As String) As String
        Dim schemas As New XmlSchemaSet()
        schemas.Add(Nothing, arquivoXsd)
        Dim erros As New XmlValidationErrorBuilder()
        XDocument.Load(arquivoXml).Validate(schemas, AddressOf erros.ValidationEventHandler)
        Return erros.GetErrors()
    End Function

    ''' <summary>
    ''' Takes the accents off the letters (Ç becomes C, Ã becomes A).
    ''' </summary>
    Public Function TiraGraficos(texto As String) As String
        Dim resultado As New System.Text.StringBuilder
        For Each letra As Char In texto.Normalize(System.Text.NormalizationForm.FormD)
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(letra) <> Globalization.UnicodeCategory.NonSpacingMark Then resultado.Append(letra)
        Next
        Return resultado.ToString.Normalize(System.Text.NormalizationForm.FormC)
    End Function

    ''' <summary>
    ''' Refreshes the grid shown (the history grid on the second tab of modes 3 and 5) and counts its
    ''' records by status into the four counters. After a read (novaLeitura True) it also keeps the
    ''' heading and captions of the document to print.
    ''' </summary>
    Public Sub AtualizaGrid(novaLeitura As Boolean, Optional titulo As String = Nothing, Optional col1 As String = Nothing, Optional col2 As String = Nothing)
        If novaLeitura Then
            CadSis.Titulo = titulo
            Coluna1 = col1
            Coluna2 = col2
        End If
        Dim historico As Boolean = (Modo = 3 Or Modo = 5) And SubModo = 2
        Dim grid As DevExpress.XtraGrid.GridControl = If(historico, MdiPrincipal.HistoricoGridControl, MdiPrincipal.CSVGridControl)
        grid.RefreshDataSource()
        Dim contagem(3) As Integer
        If TypeOf grid.DataSource Is IEnumerable Then
            For Each item As Object In grid.DataSource
                contagem(CInt(item.Status)) += 1
            Next
        End If
        With MdiPrincipal
            If historico Then
                .lblInvalidosHistorico.Text = contagem(0)
                .lblInconsistentesHistorico.Text = contagem(1)
                .lblPendentesHistorico.Text = contagem(2)
                .lblEnviadoHistorico.Text = contagem(3)
            Else
                .lblInvalidos.Text = contagem(0)
                .lblInconsistentes.Text = contagem(1)
                .lblPendentes.Text = contagem(2)
                .lblEnviados.Text = contagem(3)
            End If
        End With
    End Sub

End Module
