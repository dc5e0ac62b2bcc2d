' Stand-in for SQL Server's storage and execution: runs the translated statements on one SQLite
' file and types the results as SQL Server would (int, decimal, datetime, bit, nvarchar ...).
' Dates are kept as text in one form, yyyy-MM-dd HH:mm:ss.fff, so that comparisons and YEAR() work.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

''' <summary>A result: the columns and rows of a SELECT, or the rows an INSERT/UPDATE changed.</summary>
Public Class Resultado
    Public Colunas As List(Of ColunaSql)
    Public Linhas As New List(Of Object())
    Public Afetadas As Long
    Public Comando As Integer
End Class

Public Class Banco
    Private ReadOnly conexao As SqliteConnection
    Private ReadOnly trava As New Object
    Private ReadOnly esquema As New Dictionary(Of String, List(Of ColunaSql))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly tradutor As TSql

    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Shared ReadOnly Base1900 As New DateTime(1900, 1, 1)

    ''' <summary>Opens the SQLite file; a new file gets the schema script and then the seed script.</summary>
    Sub New(arquivo As String, scriptEsquema As String, scriptExemplo As String)
        Dim novo = Not File.Exists(arquivo)
        tradutor = New TSql(AddressOf ColunasDaTabela)
        conexao = New SqliteConnection("Data Source=" & arquivo)
        conexao.Open()
        RegistrarFuncoes()
        If novo Then
            Try
                ExecutarScript(File.ReadAllText(scriptEsquema))
                If scriptExemplo <> "" Then ExecutarScript(File.ReadAllText(scriptExemplo))
            Catch
                conexao.Close()
                SqliteConnection.ClearAllPools()
                File.Delete(arquivo)
                Throw
            End Try
        End If
    End Sub

    Private Sub RegistrarFuncoes()
        ' SQL Server's default collation: case-insensitive (accents count) and trailing spaces ignored.
        conexao.CreateCollation("TSQL", Function(a As String, b As String) _
            Inv.CompareInfo.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c),
                CompareOptions.IgnoreCase Or CompareOptions.IgnoreKanaType Or CompareOptions.IgnoreWidth))
        conexao.CreateFunction("year", Function(x As Object) ParteData(x, Function(d) d.Year), True)
        conexao.CreateFunction("month", Function(x As Object) ParteData(x, Function(d) d.Month), True)
        conexao.CreateFunction("day", Function(x As Object) ParteData(x, Function(d) d.Day), True)
        conexao.CreateFunction("getdate", Function() Canonica(DateTime.Now), False)
        ' The CHECK of each numeric column: error 245, as SQL Server, for a value that does not convert.
        conexao.CreateFunction("tsql_converte", Function(valor As Object, tipo As String) As Boolean
                                                    Converter(valor, TipoSql.Ler(tipo))
                                                    Return True
                                                End Function, True)
        conexao.CreateFunction("tsql_right", Function(s As Object, n As Object) As Object
                                                 If EhNulo(s) OrElse EhNulo(n) Then Return DBNull.Value
                                                 Dim texto = Convert.ToString(s, Inv)
                                                 ' A negative count gives an empty string here,
                                                 ' whereas SQL Server's RIGHT fails with an invalid
                                                 ' length error.
                                                 Dim qtd = Math.Max(0, Math.Min(CInt(n), texto.Length))
                                                 Return texto.Substring(texto.Length - qtd)
                                             End Function, True)
        conexao.CreateFunction("tsql_datediff", Function(unidade As String, a As Object, b As Object) As Object
                                                    Dim d1 = LerData(a), d2 = LerData(b)
                                                    If d1 Is Nothing OrElse d2 Is Nothing Then Return DBNull.Value
                                                    Select Case unidade.ToUpperInvariant
                                                        Case "YEAR", "YY", "YYYY" : Return CLng(d2.Value.Year - d1.Value.Year)
                                                        Case "MONTH", "MM", "M" : Return CLng((d2.Value.Year * 12 + d2.Value.Month) - (d1.Value.Year * 12 + d1.Value.Month))
                                                        Case "DAY", "DD", "D" : Return CLng((d2.Value.Date - d1.Value.Date).TotalDays)
                                                    End Select
                                                    ' Only the year, month and day units are known here.
                                                    ' SQL Server also accepts hour, minute, second, week
                                                    ' and other dateparts, which this function rejects
                                                    ' with error 155.
                                                    Throw New ErroSql(155, "'" & unidade & "' is not a recognized datediff option.")
                                                End Function, True)
    End Sub

    Private Shared Function EhNulo(x As Object) As Boolean
        Return x Is Nothing OrElse TypeOf x Is DBNull
    End Function

    Private Shared Function ParteData(x As Object, parte As Func(Of DateTime, Integer)) As Object
        Dim d = LerData(x)
        If d Is Nothing Then Return DBNull.Value
        Return CLng(parte(d.Value))
    End Function

#Region "Dates"

    Private Shared ReadOnly DataYmd As New Regex("^\s*(\d{4})[-/.](\d{1,2})[-/.](\d{1,2})(?:[ T]+(\d{1,2}):(\d{2})(?::(\d{2})(?:\.(\d{1,7}))?)?)?\s*$")
    Private Shared ReadOnly DataMdy As New Regex("^\s*(\d{1,2})/(\d{1,2})/(\d{4})(?:\s+(\d{1,2}):(\d{2})(?::(\d{2})(?:\.(\d{1,7}))?)?)?\s*$")

    ''' <summary>A date written as text (yyyy/MM/dd, yyyy-MM-dd, MM/dd/yyyy as SQL Server's us_english, with or without time), or Nothing.</summary>
    Shared Function LerDataTexto(texto As String) As DateTime?
        Dim m = DataYmd.Match(texto)
        Dim ano = 1, mes = 2, dia = 3
        If Not m.Success Then
            m = DataMdy.Match(texto)
            If Not m.Success Then Return Nothing
            ano = 3 : mes = 1 : dia = 2
        End If
        Try
            Dim d As New DateTime(CInt(m.Groups(ano).Value), CInt(m.Groups(mes).Value), CInt(m.Groups(dia).Value))
            If m.Groups(4).Success Then d = d.AddHours(CInt(m.Groups(4).Value)).AddMinutes(CInt(m.Groups(5).Value))
            If m.Groups(6).Success Then d = d.AddSeconds(CInt(m.Groups(6).Value))
            If m.Groups(7).Success Then d = d.AddTicks(CLng(m.Groups(7).Value.PadRight(7, "0"c)))
            Return d
        Catch ex As ArgumentOutOfRangeException
            Return Nothing
        End Try
    End Function

    ''' <summary>The stored form of a date written as text, or Nothing when the text is no date.</summary>
    Shared Function DataCanonica(texto As String) As String
        Dim d = LerDataTexto(texto)
        Return If(d Is Nothing, Nothing, Canonica(d.Value))
    End Function

    Shared Function Canonica(d As DateTime) As String
        ' Milliseconds are kept exactly, whereas SQL Server's datetime rounds them to steps of
        ' .000, .003 or .007 seconds.
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
    End Function

    Private Shared Function LerData(x As Object) As DateTime?
        If EhNulo(x) Then Return Nothing
        If TypeOf x Is String Then
            If CStr(x).Trim = "" Then Return Base1900
            Return LerDataTexto(CStr(x))
        End If
        If TypeOf x Is Long OrElse TypeOf x Is Double Then Return Base1900.AddDays(CDbl(x))
        Return Nothing
    End Function

#End Region

#Region "Running"

    ''' <summary>Runs a script: batches separated by GO lines, statements by ";".</summary>
    Sub ExecutarScript(script As String)
        For Each lote In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            Executar(lote, New Dictionary(Of String, Object))
        Next
    End Sub

    ''' <summary>
    ''' Runs a batch with its parameters (names with @, any case) and returns one result per
    ''' statement. A failing statement raises ErroSql; the results before it are lost.
    ''' </summary>
    Function Executar(lote As String, parametros As Dictionary(Of String, Object)) As List(Of Resultado)
        SyncLock trava
            Dim resultados As New List(Of Resultado)
            For Each t In tradutor.Traduzir(lote)
                If t.Ignorar Then Continue For
                Try
                    resultados.Add(ExecutarComando(t, parametros))
                Catch ex As SqliteException
                    Throw ErroDoSqlite(ex, t.Sql)
                End Try
                If t.Ddl Then esquema.Clear()
            Next
            Return resultados
        End SyncLock
    End Function

    ''' <summary>SQL Server's number and wording for the SQLite errors the program can meet; the SQLite text follows.</summary>
    Private Shared Function ErroDoSqlite(ex As SqliteException, sql As String) As ErroSql
        Dim detalhe = " (SQLite: " & ex.SqliteErrorCode & " " & ex.Message & " [" & sql & "])"
        Dim m = Regex.Match(ex.Message, "no such table: ([^\s']+)")
        If m.Success Then Return New ErroSql(208, "Invalid object name '" & m.Groups(1).Value & "'." & detalhe)
        m = Regex.Match(ex.Message, "no such column: ([^\s']+)")
        If m.Success Then Return New ErroSql(207, "Invalid column name '" & m.Groups(1).Value & "'." & detalhe)
        m = Regex.Match(ex.Message, "ambiguous column name: ([^\s']+)")
        If m.Success Then Return New ErroSql(209, "Ambiguous column name '" & m.Groups(1).Value & "'." & detalhe)
        m = Regex.Match(ex.Message, "duplicate column name: ([^\s']+)")
        If m.Success Then Return New ErroSql(2705, "Column names in each table must be unique. Column name '" & m.Groups(1).Value & "' is specified more than once." & detalhe)
        m = Regex.Match(ex.Message, "Conversion failed when converting .* to data type \w+\.")
        If m.Success Then Return New ErroSql(245, m.Value)
        If ex.Message.Contains("syntax error") Then Return New ErroSql(102, "Incorrect syntax." & detalhe)
        Return New ErroSql(50000, ex.Message & detalhe)
    End Function

    Private Function ExecutarComando(t As Traducao, parametros As Dictionary(Of String, Object)) As Resultado
        Using cmd = conexao.CreateCommand()
            cmd.CommandText = t.Sql
            For Each nome In t.Parametros
                Dim valor As Object = Nothing
                If Not parametros.TryGetValue(nome, valor) Then Throw New ErroSql(137, "Must declare the scalar variable """ & nome & """.")
                cmd.Parameters.AddWithValue(nome, ValorSqlite(valor))
            Next
            Dim r As New Resultado With {.Comando = t.Comando}
            Using rd = cmd.ExecuteReader()
                If rd.FieldCount = 0 Then
                    ' -1: no row count (CREATE, ALTER), as SQL Server
                    r.Afetadas = If(t.Comando = 0, -1, Math.Max(rd.RecordsAffected, 0))
                    Return r
                End If
                Dim brutos As New List(Of Object())
                While rd.Read()
                    Dim linha(rd.FieldCount - 1) As Object
                    rd.GetValues(linha)
                    brutos.Add(linha)
                End While
                Dim colunas = t.Colunas
                If colunas Is Nothing OrElse colunas.Count <> rd.FieldCount Then
                    colunas = Enumerable.Range(0, rd.FieldCount).Select(Function(i) New ColunaSql(rd.GetName(i), Nothing)).ToList
                End If
                r.Colunas = New List(Of ColunaSql)
                For i = 0 To colunas.Count - 1
                    Dim indice = i
                    r.Colunas.Add(New ColunaSql(colunas(i).Nome, TipoDoResultado(colunas(i).Tipo, brutos.Select(Function(l) l(indice)))))
                Next
                For Each bruto In brutos
                    Dim linha(bruto.Length - 1) As Object
                    For i = 0 To bruto.Length - 1
                        linha(i) = Converter(bruto(i), r.Colunas(i).Tipo)
                    Next
                    r.Linhas.Add(linha)
                Next
                r.Afetadas = r.Linhas.Count
            End Using
            Return r
        End Using
    End Function

    ''' <summary>Column names and types of a table as declared in the schema; Nothing for an unknown table.</summary>
    Private Function ColunasDaTabela(tabela As String) As List(Of ColunaSql)
        Dim cols As List(Of ColunaSql) = Nothing
        If esquema.TryGetValue(tabela, cols) Then Return cols
        Using cmd = conexao.CreateCommand()
            cmd.CommandText = "SELECT name, type FROM pragma_table_info(@t)"
            cmd.Parameters.AddWithValue("@t", tabela)
            Using rd = cmd.ExecuteReader()
                cols = New List(Of ColunaSql)
                While rd.Read()
                    cols.Add(New ColunaSql(rd.GetString(0), TipoSql.Ler(rd.GetString(1))))
                End While
            End Using
        End Using
        If cols.Count = 0 Then cols = Nothing
        esquema(tabela) = cols
        Return cols
    End Function

#End Region

#Region "Values"

    Private Shared ReadOnly Inteiro As New Regex("^-?(0|[1-9]\d{0,17})$")

    ''' <summary>
    ''' A parameter value as SQLite keeps it: dates (DateTime or date text) in the stored text form,
    ''' whole numbers written as text as numbers (SQL Server converts them where an int is
    ''' compared), Boolean as 0/1, Decimal as REAL.
    ''' </summary>
    Shared Function ValorSqlite(valor As Object) As Object
        If EhNulo(valor) Then Return DBNull.Value
        Select Case True
            Case TypeOf valor Is DateTime : Return Canonica(CDate(valor))
            Case TypeOf valor Is Boolean : Return If(CBool(valor), 1L, 0L)
            ' A Decimal is stored as a Double, so digits past about 15 significant figures are
            ' lost, whereas SQL Server's decimal keeps its declared precision exactly.
            Case TypeOf valor Is Decimal : Return CDbl(valor)
            Case TypeOf valor Is String
                Dim texto = CStr(valor)
                Dim data = DataCanonica(texto)
                If data IsNot Nothing Then Return data
                If Inteiro.IsMatch(texto) Then Return Long.Parse(texto, Inv)
                Return texto
        End Select
        Return valor
    End Function

    ''' <summary>
    ''' The type sent for a column: the one its expression has in SQL Server, else one that fits
    ''' the values (int, float, nvarchar, varbinary).
    ''' </summary>
    Private Shared Function TipoDoResultado(tipo As TipoSql, valores As IEnumerable(Of Object)) As TipoSql
        Dim presentes = valores.Where(Function(v) Not EhNulo(v)).ToList
        If tipo Is Nothing Then
            If presentes.Count = 0 OrElse presentes.All(Function(v) TypeOf v Is Long) Then
                tipo = New TipoSql("int")
            ElseIf presentes.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Double) Then
                tipo = New TipoSql("float")
            ElseIf presentes.All(Function(v) TypeOf v Is Byte()) Then
                tipo = New TipoSql("varbinary", tamanho:=-1)
            Else
                tipo = New TipoSql("nvarchar", tamanho:=4000)
            End If
        End If
        Select Case tipo.Nome
            Case "int", "smallint", "tinyint"
                ' A value outside the int range makes the column bigint here, whereas SQL Server
                ' keeps an int expression int and fails with an arithmetic overflow when it leaves
                ' the range.
                If presentes.Any(Function(v) TypeOf v Is Long AndAlso (CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue)) Then Return New TipoSql("bigint")
                Return New TipoSql("int")
            Case "char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname"
                Dim longo = tipo.Tamanho < 0 OrElse tipo.Nome.EndsWith("text") OrElse presentes.Any(Function(v) Convert.ToString(v, Inv).Length > 4000)
                ' Every character type, char and varchar included, is sent as nvarchar(4000) or
                ' nvarchar(max) and its declared length is dropped, whereas SQL Server reports the
                ' column's own type and length.
                Return New TipoSql("nvarchar", tamanho:=If(longo, -1, 4000))
            Case "binary", "varbinary", "image"
                Dim longo = tipo.Tamanho < 0 OrElse tipo.Nome = "image" OrElse presentes.Any(Function(v) TypeOf v Is Byte() AndAlso CType(v, Byte()).Length > 8000)
                Return New TipoSql("varbinary", tamanho:=If(longo, -1, 8000))
            Case "real"
                ' A real column comes back as float, a Double, whereas SQL Server's real is a
                ' 4-byte float that reaches .NET as a Single.
                Return New TipoSql("float")
            Case "date", "smalldatetime", "datetime2"
                ' date, smalldatetime and datetime2 all come back as datetime, whereas SQL Server
                ' keeps each type, so date has no time part and datetime2 keeps more fractional
                ' digits.
                Return New TipoSql("datetime")
        End Select
        Return tipo
    End Function

    ''' <summary>A stored value as the column's type: Integer, Long, Boolean, Decimal, Double, DateTime, String or Byte().</summary>
    Private Shared Function Converter(valor As Object, tipo As TipoSql) As Object
        If EhNulo(valor) Then Return Nothing
        Try
            Select Case tipo.Nome
                Case "int"
                    If TypeOf valor Is String Then Return If(CStr(valor).Trim = "", 0, Integer.Parse(CStr(valor).Trim, Inv))
                    Return CInt(Math.Truncate(Convert.ToDouble(valor, Inv)))
                Case "bigint"
                    If TypeOf valor Is String Then Return If(CStr(valor).Trim = "", 0L, Long.Parse(CStr(valor).Trim, Inv))
                    Return CLng(Math.Truncate(Convert.ToDouble(valor, Inv)))
                Case "bit"
                    ' Text other than true (any case) or 1, after trimming, gives False with no
                    ' error. SQL Server instead gives 1 for any other non-zero number and fails on
                    ' text that is neither a number nor true or false.
                    If TypeOf valor Is String Then Return CStr(valor).Trim.ToLowerInvariant = "true" OrElse CStr(valor).Trim = "1"
                    Return Convert.ToDouble(valor, Inv) <> 0
                Case "decimal"
                    Dim d = If(TypeOf valor Is String, Decimal.Parse(CStr(valor).Trim, NumberStyles.Float, Inv), Convert.ToDecimal(valor, Inv))
                    Return Math.Round(d, tipo.Escala, MidpointRounding.AwayFromZero)
                Case "float"
                    Return Convert.ToDouble(valor, Inv)
                Case "datetime"
                    Dim d = LerData(valor)
                    If d Is Nothing Then Throw New FormatException
                    Return d.Value
                Case "varbinary"
                    If TypeOf valor Is Byte() Then Return valor
                    Return System.Text.Encoding.Unicode.GetBytes(Convert.ToString(valor, Inv))
                Case Else
                    If TypeOf valor Is Byte() Then Return System.Text.Encoding.Unicode.GetString(CType(valor, Byte()))
                    Return Convert.ToString(valor, Inv)
            End Select
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is InvalidCastException
            Throw New ErroSql(245, "Conversion failed when converting the value '" & Convert.ToString(valor, Inv) & "' to data type " & tipo.Nome & ".")
        End Try
    End Function

#End Region

End Class
