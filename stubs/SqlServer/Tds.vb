' Stand-in for SQL Server's network side: TDS 7.4 as System.Data.SqlClient (Mono, .NET Framework)
' speaks it. PRELOGIN (no TLS: ENCRYPT_NOT_SUP), LOGIN7 (any user is accepted), SQL batches, RPC
' sp_executesql (how SqlClient sends every statement with parameters), attention. Results go back
' as COLMETADATA, ROW and DONE tokens, errors as an ERROR token so that SqlClient throws SqlException.
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text

Public Class ConexaoTds
    Private Const PacoteResposta As Byte = &H4
    ' Collation SQL_Latin1_General_CP1_CI_AS (LCID 1033, sort id 52: code page 1252).
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private ReadOnly cliente As TcpClient
    Private ReadOnly fluxo As NetworkStream
    Private ReadOnly banco As Banco
    Private tamanhoPacote As Integer = 4096

    Sub New(cliente As TcpClient, banco As Banco)
        Me.cliente = cliente
        Me.banco = banco
        cliente.NoDelay = True
        fluxo = cliente.GetStream()
    End Sub

    ''' <summary>Answers the client's messages until it disconnects.</summary>
    Sub Atender()
        Try
            Do
                Dim tipo As Byte
                Dim dados = LerMensagem(tipo)
                If dados Is Nothing Then Exit Do
                Select Case tipo
                    Case &H12 : ResponderPrelogin()
                    Case &H10 : ResponderLogin(dados)
                    Case &H1 : ResponderLote(dados)
                    Case &H3 : ResponderRpc(dados)
                    Case &H6 ' attention: the request already ran to its end, so only the acknowledgement is due
                        Dim r As New Fichas
                        r.Done(&HFD, &H20, 0, 0)
                        Enviar(r)
                    Case Else
                        Dim r As New Fichas
                        r.Erro(New ErroSql(0, "TDS message type " & tipo & " is not supported."))
                        r.Done(&HFD, &H2, 0, 0)
                        Enviar(r)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString)
        Finally
            cliente.Close()
        End Try
    End Sub

#Region "Packets"

    ''' <summary>Reads one whole message (packets up to the end-of-message status); Nothing when the client has gone.</summary>
    Private Function LerMensagem(ByRef tipo As Byte) As Byte()
        Dim mensagem As New MemoryStream
        Dim cabecalho(7) As Byte
        Do
            If Not LerTudo(cabecalho, 8) Then Return Nothing
            tipo = cabecalho(0)
            Dim tamanho = (CInt(cabecalho(2)) << 8) Or cabecalho(3)
            Dim corpo(tamanho - 9) As Byte
            If Not LerTudo(corpo, tamanho - 8) Then Return Nothing
            mensagem.Write(corpo, 0, corpo.Length)
            ' Status bit 1 = end of message. Bits 8 and 16 ask to reset the pooled connection's
            ' session: there is no session state here to reset.
            If (cabecalho(1) And 1) = 1 Then Exit Do
        Loop
        Return mensagem.ToArray
    End Function

    Private Function LerTudo(buffer As Byte(), quantos As Integer) As Boolean
        Dim lidos = 0
        While lidos < quantos
            Dim n = fluxo.Read(buffer, lidos, quantos - lidos)
            If n = 0 Then Return False
            lidos += n
        End While
        Return True
    End Function

    ''' <summary>Sends a reply message split into packets of the negotiated size.</summary>
    Private Sub Enviar(fichas As Fichas)
        Dim dados = fichas.ToArray
        Dim maximo = tamanhoPacote - 8
        Dim pos = 0
        Dim numero As Byte = 1
        Do
            Dim n = Math.Min(maximo, dados.Length - pos)
            Dim ultimo = pos + n >= dados.Length
            Dim pacote(n + 7) As Byte
            pacote(0) = PacoteResposta
            pacote(1) = If(ultimo, CByte(1), CByte(0))
            pacote(2) = CByte((n + 8) >> 8)
            pacote(3) = CByte((n + 8) And &HFF)
            ' The SPID bytes 4 and 5 and the window byte 7 are left zero, whereas SQL Server
            ' writes the session's SPID into every packet header it sends.
            pacote(6) = numero
            Array.Copy(dados, pos, pacote, 8, n)
            fluxo.Write(pacote, 0, pacote.Length)
            pos += n
            numero = CByte((numero + 1) And &HFF)
            If ultimo Then Exit Do
        Loop
    End Sub

#End Region

#Region "Login"

    Private Sub ResponderPrelogin()
        ' Options VERSION, ENCRYPTION (2 = not supported), INSTOPT (0 = instance matches), THREADID, MARS (off).
        Dim opcoes As (Token As Byte, Dados As Byte())() = {
            (CByte(0), New Byte() {15, 0, 0, 0, 0, 0}),
            (CByte(1), New Byte() {2}),
            (CByte(2), New Byte() {0}),
            (CByte(3), New Byte() {}),
            (CByte(4), New Byte() {0})}
        Dim r As New Fichas
        Dim deslocamento = opcoes.Length * 5 + 1
        For Each o In opcoes
            r.Byte1(o.Token)
            r.UInt16BE(deslocamento)
            r.UInt16BE(o.Dados.Length)
            deslocamento += o.Dados.Length
        Next
        r.Byte1(&HFF)
        For Each o In opcoes
            r.Bytes(o.Dados)
        Next
        Enviar(r)
    End Sub

    Private Sub ResponderLogin(dados As Byte())
        Dim pedido = BitConverter.ToInt32(dados, 8)
        If pedido >= 512 AndAlso pedido <= 32767 Then tamanhoPacote = pedido
        Dim nomeBanco = LerTextoLogin(dados, 68)
        If nomeBanco = "" Then nomeBanco = "master"

        Dim r As New Fichas
        r.EnvChangeTexto(1, nomeBanco, "master")
        r.EnvChangeBytes(7, Collation)
        r.EnvChangeTexto(2, "us_english", "")
        ' LOGINACK: interface SQL, TDS 7.4, program name, version 15.0
        Dim ack As New Fichas
        ack.Byte1(1)
        ' TDS 7.4 and version 15.0 are sent whatever the client's LOGIN7 asked for, while SQL
        ' Server answers with the lower of its own and the client's TDS version and its real build
        ' number.
        ack.Bytes({&H74, &H0, &H0, &H4})
        ack.BVarChar("Microsoft SQL Server")
        ack.Bytes({15, 0, 0, 0})
        r.Byte1(&HAD)
        r.UInt16(ack.Tamanho)
        r.Bytes(ack.ToArray)
        r.EnvChangeTexto(4, tamanhoPacote.ToString, "4096")
        r.Done(&HFD, 0, 0, 0)
        Enviar(r)
    End Sub

    ''' <summary>A text of LOGIN7 given by its offset/length pair at position pos (offsets from the start of LOGIN7).</summary>
    Private Shared Function LerTextoLogin(dados As Byte(), pos As Integer) As String
        If dados.Length < pos + 4 Then Return ""
        Dim ini = BitConverter.ToUInt16(dados, pos)
        Dim qtd = BitConverter.ToUInt16(dados, pos + 2)
        If ini + qtd * 2 > dados.Length Then Return ""
        Return Encoding.Unicode.GetString(dados, ini, qtd * 2)
    End Function

#End Region

#Region "Requests"

    Private Sub ResponderLote(dados As Byte())
        Dim pos = BitConverter.ToInt32(dados, 0) ' ALL_HEADERS
        Dim sql = Encoding.Unicode.GetString(dados, pos, dados.Length - pos)
        Dim r As New Fichas
        Try
            Dim resultados = banco.Executar(sql, New Dictionary(Of String, Object))
            If resultados.Count = 0 Then r.Done(&HFD, 0, 0, 0)
            For i = 0 To resultados.Count - 1
                EscreverResultado(r, resultados(i), &HFD, i < resultados.Count - 1)
            Next
        Catch ex As Exception
            r = New Fichas
            r.Erro(ErroDe(ex))
            r.Done(&HFD, &H2, 0, 0)
        End Try
        Enviar(r)
    End Sub

    ''' <summary>RPC: only sp_executesql (procedure id 10 or by name): @stmt, @params, then the values.</summary>
    Private Sub ResponderRpc(dados As Byte())
        Dim r As New Fichas
        Try
            Dim leitor As New LeitorTds(dados)
            leitor.Pos = BitConverter.ToInt32(dados, 0) ' ALL_HEADERS
            Dim tamanhoNome = leitor.UInt16()
            Dim procedimento As String
            If tamanhoNome = &HFFFF Then
                ' Only procedure id 10 is recognized here. SQL Server also runs the other numbered
                ' system procedures, such as sp_prepare and sp_execute, and any stored procedure
                ' by name. All of those end in error 2812 in this stub.
                procedimento = If(leitor.UInt16() = 10, "sp_executesql", "?")
            Else
                procedimento = leitor.Texto(tamanhoNome)
            End If
            If Not procedimento.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Throw New ErroSql(2812, "Could not find stored procedure '" & procedimento & "'.")
            End If
            ' The option flags are read and then ignored, so no-metadata or recompile requests
            ' change nothing here, unlike SQL Server.
            leitor.UInt16() ' option flags
            Dim valores As New List(Of (Nome As String, Valor As Object))
            While leitor.Pos < dados.Length
                Dim nome = leitor.Texto(leitor.Byte1())
                ' The status flags are ignored, so a parameter marked as output is handled as
                ' input and no RETURNVALUE token is ever sent. SQL Server returns the values of
                ' output parameters.
                leitor.Byte1() ' status flags
                valores.Add((nome, leitor.Valor()))
            End While
            Dim sql = CStr(valores(0).Valor)
            Dim parametros As New Dictionary(Of String, Object)
            ' The @params declaration in valores(1) is never parsed. Values keep the type they
            ' arrived with and are keyed only by their lower-cased name, while SQL Server converts
            ' each value to its declared type.
            For i = 2 To valores.Count - 1
                parametros(valores(i).Nome.ToLowerInvariant) = valores(i).Valor
            Next
            For Each res In banco.Executar(sql, parametros)
                EscreverResultado(r, res, &HFF, True)
            Next
            r.Byte1(&H79) ' RETURNSTATUS 0
            r.Int32(0)
            r.Done(&HFE, 0, &HE0, 0)
        Catch ex As Exception
            r = New Fichas
            r.Erro(ErroDe(ex))
            r.Done(&HFE, &H2, &HE0, 0)
        End Try
        Enviar(r)
    End Sub

    ''' <summary>The error sent for a failed request; a fault of the stand-in itself is also written to stderr.</summary>
    Private Shared Function ErroDe(ex As Exception) As ErroSql
        If TypeOf ex Is ErroSql Then Return CType(ex, ErroSql)
        Console.Error.WriteLine(ex.ToString)
        Return New ErroSql(50000, "SQL Server stand-in: " & ex.Message)
    End Function

    Private Shared Sub EscreverResultado(r As Fichas, res As Resultado, ficha As Byte, mais As Boolean)
        Dim status = If(res.Afetadas < 0, 0, &H10) Or If(mais, 1, 0)
        If res.Colunas IsNot Nothing Then
            r.ColMetadata(res.Colunas)
            For Each linha In res.Linhas
                r.Linha(res.Colunas, linha)
            Next
        End If
        r.Done(ficha, status, res.Comando, Math.Max(res.Afetadas, 0))
    End Sub

#End Region

End Class

''' <summary>Reads RPC parameter values (TYPE_INFO then value) as .NET values.</summary>
Public Class LeitorTds
    Private ReadOnly dados As Byte()
    Public Pos As Integer

    Sub New(dados As Byte())
        Me.dados = dados
    End Sub

    Function Byte1() As Byte
        Pos += 1
        Return dados(Pos - 1)
    End Function

    Function UInt16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(dados, Pos - 2)
    End Function

    Function Int32() As Integer
        Pos += 4
        Return BitConverter.ToInt32(dados, Pos - 4)
    End Function

    Function Bytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(dados, Pos, b, 0, n)
        Pos += n
        Return b
    End Function

    ''' <summary>UCS-2 text of n characters.</summary>
    Function Texto(n As Integer) As String
        Pos += n * 2
        Return Encoding.Unicode.GetString(dados, Pos - n * 2, n * 2)
    End Function

    ''' <summary>One parameter: TYPE_INFO, then its value (Nothing for NULL).</summary>
    Function Valor() As Object
        Dim tipo = Byte1()
        Select Case tipo
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 ' INTN, BITN, FLTN, MONEYN, DATETIMN, GUID
                Byte1()
                Dim n = Byte1()
                If n = 0 Then Return Nothing
                Return Fixo(tipo, Bytes(n))
            Case &H30, &H32, &H34, &H38, &H7F, &H3B, &H3E, &H3D, &H3A, &H3C, &H7A ' fixed-length types
                Dim tamanhos As New Dictionary(Of Byte, Integer) From {{&H30, 1}, {&H32, 1}, {&H34, 2}, {&H38, 4}, {&H7F, 8}, {&H3B, 4}, {&H3E, 8}, {&H3D, 8}, {&H3A, 4}, {&H3C, 8}, {&H7A, 4}}
                Return Fixo(tipo, Bytes(tamanhos(tipo)))
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                Byte1()
                Byte1() ' precision
                Dim escala = Byte1()
                Dim n = Byte1()
                If n = 0 Then Return Nothing
                Return ValorDecimal(Bytes(n), escala)
            Case &H28 ' DATEN
                Dim n = Byte1()
                If n = 0 Then Return Nothing
                Return DateTime.MinValue.AddDays(Dias3(Bytes(3)))
            Case &H2A ' DATETIME2N
                Dim escala = Byte1()
                Dim n = Byte1()
                If n = 0 Then Return Nothing
                Dim b = Bytes(n)
                Dim unidades As Long = 0
                For i = n - 4 To 0 Step -1
                    unidades = (unidades << 8) Or b(i)
                Next
                Dim dias = Dias3({b(n - 3), b(n - 2), b(n - 1)})
                Return DateTime.MinValue.AddDays(dias).AddTicks(unidades * CLng(Math.Pow(10, 7 - escala)))
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' NVARCHAR, NCHAR, BIGVARCHR, BIGCHAR, BIGVARBIN, BIGBINARY
                Dim maximo = UInt16()
                If tipo <> &HA5 AndAlso tipo <> &HAD Then Bytes(5) ' collation
                Dim b As Byte()
                If maximo = &HFFFF Then
                    b = Plp()
                Else
                    Dim n = UInt16()
                    b = If(n = &HFFFF, Nothing, Bytes(n))
                End If
                If b Is Nothing Then Return Nothing
                If tipo = &HE7 OrElse tipo = &HEF Then Return Encoding.Unicode.GetString(b)
                If tipo = &HA7 OrElse tipo = &HAF Then Return Encoding.GetEncoding(1252).GetString(b)
                Return b
            Case &H62 ' SSVARIANT
                Int32()
                Dim n = Int32()
                If n = 0 Then Return Nothing
                Dim fim = Pos + n
                Dim baseTipo = Byte1()
                Dim props = Byte1()
                Dim v As Object
                Select Case baseTipo
                    Case &HE7, &HEF, &HA7, &HAF
                        Bytes(props)
                        Dim b = Bytes(fim - Pos)
                        v = If(baseTipo = &HE7 OrElse baseTipo = &HEF, Encoding.Unicode.GetString(b), Encoding.GetEncoding(1252).GetString(b))
                    Case &H6A, &H6C
                        Byte1()
                        Dim escala = Byte1()
                        v = ValorDecimal(Bytes(fim - Pos), escala)
                    Case Else
                        Bytes(props)
                        v = Fixo(baseTipo, Bytes(fim - Pos))
                End Select
                Pos = fim
                Return v
        End Select
        ' Types not handled above, such as time, datetimeoffset, xml or table-valued parameters,
        ' are refused with error 8016, though SQL Server accepts them.
        Throw New ErroSql(8016, "The parameter type 0x" & tipo.ToString("X2") & " is not supported.")
    End Function

    Private Function Plp() As Byte()
        Dim total = BitConverter.ToUInt64(dados, Pos)
        Pos += 8
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = Int32()
            If n = 0 Then Exit Do
            ms.Write(Bytes(n), 0, n)
        Loop
        Return ms.ToArray
    End Function

    Private Shared Function Dias3(b As Byte()) As Integer
        Return b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16)
    End Function

    Private Shared Function ValorDecimal(b As Byte(), escala As Integer) As Decimal
        Dim magnitude As New BigInteger(b.Skip(1).Concat({CByte(0)}).ToArray)
        Dim d = CDec(magnitude) / CDec(Math.Pow(10, escala))
        Return If(b(0) = 1, d, -d)
    End Function

    Private Shared Function Fixo(tipo As Byte, b As Byte()) As Object
        Select Case b.Length
            Case 1 : If tipo = &H68 OrElse tipo = &H32 Then Return b(0) <> 0 Else Return CLng(b(0))
            Case 2 : Return CLng(BitConverter.ToInt16(b, 0))
            Case 4
                If tipo = &H6D OrElse tipo = &H3B Then Return CDbl(BitConverter.ToSingle(b, 0))
                If tipo = &H6F OrElse tipo = &H3A Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                If tipo = &H6E OrElse tipo = &H7A Then Return BitConverter.ToInt32(b, 0) / 10000D
                Return CLng(BitConverter.ToInt32(b, 0))
            Case 8
                If tipo = &H6D OrElse tipo = &H3E Then Return BitConverter.ToDouble(b, 0)
                If tipo = &H6F OrElse tipo = &H3D Then
                    Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) * 10 / 3.0))
                End If
                If tipo = &H6E OrElse tipo = &H3C Then Return ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D
                Return BitConverter.ToInt64(b, 0)
            Case 16 : Return New Guid(b).ToString
        End Select
        Throw New ErroSql(8016, "The parameter type 0x" & tipo.ToString("X2") & " is not supported.")
    End Function
End Class

''' <summary>Builds a reply: TDS tokens, little-endian.</summary>
Public Class Fichas
    Private ReadOnly ms As New MemoryStream

    ReadOnly Property Tamanho As Integer
        Get
            Return CInt(ms.Length)
        End Get
    End Property

    Function ToArray() As Byte()
        Return ms.ToArray
    End Function

    Sub Byte1(b As Integer)
        ms.WriteByte(CByte(b))
    End Sub

    Sub Bytes(b As Byte())
        ms.Write(b, 0, b.Length)
    End Sub

    Sub UInt16(v As Integer)
        Bytes(BitConverter.GetBytes(CUShort(v)))
    End Sub

    Sub UInt16BE(v As Integer)
        Byte1(v >> 8)
        Byte1(v And &HFF)
    End Sub

    Sub Int32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Sub BVarChar(s As String)
        Byte1(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Sub UsVarChar(s As String)
        UInt16(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Sub EnvChangeTexto(tipo As Integer, novo As String, antigo As String)
        Byte1(&HE3)
        UInt16(3 + (novo.Length + antigo.Length) * 2)
        Byte1(tipo)
        BVarChar(novo)
        BVarChar(antigo)
    End Sub

    Sub EnvChangeBytes(tipo As Integer, novo As Byte())
        Byte1(&HE3)
        UInt16(3 + novo.Length)
        Byte1(tipo)
        Byte1(novo.Length)
        Bytes(novo)
        Byte1(0)
    End Sub

    ''' <summary>DONE (&amp;HFD), DONEPROC (&amp;HFE) or DONEINPROC (&amp;HFF).</summary>
    Sub Done(ficha As Integer, status As Integer, comando As Integer, linhas As Long)
        Byte1(ficha)
        UInt16(status)
        UInt16(comando)
        Bytes(BitConverter.GetBytes(linhas))
    End Sub

    Sub Erro(ex As ErroSql)
        Dim corpo As New Fichas
        corpo.Int32(ex.Numero)
        corpo.Byte1(1) ' state
        corpo.Byte1(16) ' class: an error the user can correct
        corpo.UsVarChar(If(ex.Message.Length > 4000, ex.Message.Substring(0, 4000), ex.Message))
        corpo.BVarChar("SqlServer")
        corpo.BVarChar("")
        corpo.Int32(1)
        Byte1(&HAA)
        UInt16(corpo.Tamanho)
        Bytes(corpo.ToArray)
    End Sub

    Sub ColMetadata(colunas As List(Of ColunaSql))
        Byte1(&H81)
        UInt16(colunas.Count)
        For Each c In colunas
            Int32(0) ' user type
            ' Every column is flagged nullable whatever its definition, whereas SQL Server sets
            ' this flag per column.
            UInt16(1) ' flags: nullable
            Dim t = c.Tipo
            Select Case t.Nome
                Case "int" : Byte1(&H26) : Byte1(4)
                Case "bigint" : Byte1(&H26) : Byte1(8)
                Case "bit" : Byte1(&H68) : Byte1(1)
                Case "float" : Byte1(&H6D) : Byte1(8)
                Case "datetime" : Byte1(&H6F) : Byte1(8)
                Case "decimal"
                    Byte1(&H6A)
                    Byte1(TamanhoDecimal(t.Precisao))
                    Byte1(t.Precisao)
                    Byte1(t.Escala)
                Case "varbinary"
                    Byte1(&HA5)
                    ' The declared length is not reported. Any non-max column is described with
                    ' the 8000-byte maximum, while SQL Server sends the column's own length.
                    UInt16(If(t.Tamanho < 0, &HFFFF, 8000))
                Case Else
                    ' Any type name not matched above is described as nvarchar with the fixed
                    ' collation, where SQL Server sends the column's real type.
                    Byte1(&HE7)
                    UInt16(If(t.Tamanho < 0, &HFFFF, 8000))
                    Bytes(ConexaoTds.Collation)
            End Select
            BVarChar(c.Nome)
        Next
    End Sub

    Private Shared Function TamanhoDecimal(precisao As Integer) As Integer
        If precisao <= 9 Then Return 5
        If precisao <= 19 Then Return 9
        If precisao <= 28 Then Return 13
        Return 17
    End Function

    Sub Linha(colunas As List(Of ColunaSql), valores As Object())
        Byte1(&HD1)
        For i = 0 To colunas.Count - 1
            Dim t = colunas(i).Tipo
            Dim v = valores(i)
            Select Case t.Nome
                Case "int", "bigint", "bit", "float", "datetime"
                    If v Is Nothing Then
                        Byte1(0)
                    ElseIf t.Nome = "int" Then
                        Byte1(4) : Int32(CInt(v))
                    ElseIf t.Nome = "bigint" Then
                        Byte1(8) : Bytes(BitConverter.GetBytes(CLng(v)))
                    ElseIf t.Nome = "bit" Then
                        Byte1(1) : Byte1(If(CBool(v), 1, 0))
                    ElseIf t.Nome = "float" Then
                        Byte1(8) : Bytes(BitConverter.GetBytes(CDbl(v)))
                    Else
                        Dim d = CDate(v)
                        Dim dias = (d.Date - New DateTime(1900, 1, 1)).Days
                        Dim tempo = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                        If tempo >= 25920000 Then dias += 1 : tempo = 0
                        Byte1(8) : Int32(dias) : Bytes(BitConverter.GetBytes(CUInt(tempo)))
                    End If
                Case "decimal"
                    If v Is Nothing Then
                        Byte1(0)
                    Else
                        Dim n = TamanhoDecimal(t.Precisao) - 1
                        Dim d = CDec(v)
                        Dim inteiro = New BigInteger(Math.Abs(d) * CDec(Math.Pow(10, t.Escala)))
                        Dim b = inteiro.ToByteArray
                        Dim magnitude(n - 1) As Byte
                        Array.Copy(b, magnitude, Math.Min(b.Length, n))
                        Byte1(n + 1)
                        Byte1(If(d < 0, 0, 1))
                        Bytes(magnitude)
                    End If
                Case Else
                    Dim b As Byte() = Nothing
                    If v IsNot Nothing Then b = If(t.Nome = "varbinary", CType(v, Byte()), Encoding.Unicode.GetBytes(CStr(v)))
                    If t.Tamanho < 0 Then
                        If b Is Nothing Then
                            Bytes(BitConverter.GetBytes(&HFFFFFFFFFFFFFFFFUL))
                        Else
                            Bytes(BitConverter.GetBytes(CULng(b.Length)))
                            If b.Length > 0 Then Int32(b.Length) : Bytes(b)
                            Int32(0)
                        End If
                    ElseIf b Is Nothing Then
                        UInt16(&HFFFF)
                    Else
                        UInt16(b.Length)
                        Bytes(b)
                    End If
            End Select
        Next
    End Sub
End Class
