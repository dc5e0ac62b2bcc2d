' Stand-in for the payroll system's SQL Server (see README): listens on 127.0.0.1 for SqlClient and
' keeps the data in a SQLite file.
'   SqlServer --port N --database FILE [--schema FILE] [--seed FILE]
' A new database file gets the schema script (default: src/BancoFolha.sql, looked for in the
' program's folder and the folders above it) and then the seed script, if given.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program

    Function Main(args As String()) As Integer
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Dim opcoes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For i = 0 To args.Length - 2 Step 2
            opcoes(args(i).TrimStart("-"c)) = args(i + 1)
        Next
        If args.Length Mod 2 = 1 OrElse Not opcoes.ContainsKey("port") OrElse Not opcoes.ContainsKey("database") Then
            Console.Error.WriteLine("uso: SqlServer --port N --database ARQUIVO [--schema BancoFolha.sql] [--seed Exemplo.sql]")
            Return 2
        End If
        Dim esquema = If(opcoes.GetValueOrDefault("schema"), AcharEsquema())
        Dim banco As Banco
        Try
            banco = New Banco(opcoes("database"), esquema, If(opcoes.GetValueOrDefault("seed"), ""))
        Catch ex As Exception
            Console.Error.WriteLine("Erro ao criar o banco: " & ex.Message)
            Return 1
        End Try

        Dim ouvinte As New TcpListener(IPAddress.Loopback, CInt(opcoes("port")))
        Try
            ouvinte.Start()
        Catch ex As SocketException
            Console.Error.WriteLine("Erro ao abrir a porta " & opcoes("port") & ": " & ex.Message)
            Return 1
        End Try
        Console.WriteLine("listening on 127.0.0.1:" & CType(ouvinte.LocalEndpoint, IPEndPoint).Port)
        Console.Out.Flush()
        Do
            Dim cliente = ouvinte.AcceptTcpClient()
            Dim conexao As New ConexaoTds(cliente, banco)
            Dim t As New Thread(AddressOf conexao.Atender) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

    ''' <summary>src/BancoFolha.sql in the program's folder or the nearest folder above it that has one.</summary>
    Private Function AcharEsquema() As String
        Dim pasta = New DirectoryInfo(AppContext.BaseDirectory)
        While pasta IsNot Nothing
            Dim arquivo = Path.Combine(pasta.FullName, "src", "BancoFolha.sql")
            If File.Exists(arquivo) Then Return arquivo
            pasta = pasta.Parent
        End While
        Return Path.Combine("src", "BancoFolha.sql")
    End Function

End Module
