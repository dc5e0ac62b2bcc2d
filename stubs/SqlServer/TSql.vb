' Stand-in for SQL Server's T-SQL parser: turns the program's T-SQL statements into SQLite SQL and
' tells which columns (name and SQL Server type) a SELECT returns. Only the constructs the program's
' statements use are handled: ISNULL, CONVERT(type, x), RIGHT, TOP n, + on text, DATEDIFF,
' three-part names ([FolhaAuxiliar].[dbo].T), a number glued to AND ("12AND"), N'..', dates
' written as text, CREATE TABLE (IDENTITY, (max), text columns compared as SQL Server's
' case-insensitive collation) and ALTER TABLE ADD. YEAR, MONTH, DAY and GETDATE are SQLite
' functions registered by Banco.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Public Enum TipoSimbolo
    Nome
    Numero
    Texto
    Parametro
    Operador
    Grupo
End Enum

''' <summary>
''' A token or a parenthesised group. A name keeps its qualifiers ("A7.chapa", "[FolhaAuxiliar].[dbo].T").
''' </summary>
Public Class Simbolo
    Public Tipo As TipoSimbolo
    Public Valor As String = ""
    Public Qualificador As New List(Of String)
    Public Citado As Boolean
    Public Filhos As New List(Of Simbolo)

    Sub New(tipo As TipoSimbolo, valor As String)
        Me.Tipo = tipo
        Me.Valor = valor
    End Sub

    Function Eh(palavra As String) As Boolean
        Return Tipo = TipoSimbolo.Nome AndAlso Not Citado AndAlso Qualificador.Count = 0 AndAlso
            String.Equals(Valor, palavra, StringComparison.OrdinalIgnoreCase)
    End Function

    Function EhOperador(op As String) As Boolean
        Return Tipo = TipoSimbolo.Operador AndAlso Valor = op
    End Function

    ''' <summary>The SQLite table name: [db].[dbo].T becomes "db.T", dbo.T becomes T.</summary>
    Function NomeTabela() As String
        If Qualificador.Count >= 2 Then Return Qualificador(0) & "." & Valor
        Return Valor
    End Function
End Class

''' <summary>A SQL Server type: "int", "decimal" (with precision and scale), "nvarchar" (Tamanho -1 = max) ...</summary>
Public Class TipoSql
    Public Nome As String
    Public Precisao As Integer
    Public Escala As Integer
    Public Tamanho As Integer

    Sub New(nome As String, Optional precisao As Integer = 0, Optional escala As Integer = 0, Optional tamanho As Integer = 0)
        Me.Nome = nome.ToLowerInvariant
        Me.Precisao = precisao
        Me.Escala = escala
        Me.Tamanho = tamanho
    End Sub

    ''' <summary>Reads a declared type such as "decimal(15,2)", "nvarchar(-1)" or "INTEGER".</summary>
    Shared Function Ler(declarado As String) As TipoSql
        If String.IsNullOrWhiteSpace(declarado) Then Return Nothing
        Dim m = Regex.Match(declarado.Trim, "^(\w+)\s*(?:\(\s*(-?\d+|max)\s*(?:,\s*(\d+)\s*)?\))?", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        Dim nome = m.Groups(1).Value.ToLowerInvariant
        If nome = "integer" Then nome = "int"
        Dim n1 As Integer = 0, n2 As Integer = 0
        If m.Groups(2).Success Then n1 = If(m.Groups(2).Value.ToLowerInvariant = "max", -1, CInt(m.Groups(2).Value))
        If m.Groups(3).Success Then n2 = CInt(m.Groups(3).Value)
        Select Case nome
            Case "decimal", "numeric"
                Return New TipoSql("decimal", If(m.Groups(2).Success, n1, 18), n2)
            Case "money", "smallmoney"
                ' Both money and smallmoney become decimal(19,4) here; SQL Server describes them
                ' as their own types, and smallmoney has precision 10.
                Return New TipoSql("decimal", 19, 4)
            Case Else
                Return New TipoSql(nome, tamanho:=n1)
        End Select
    End Function

    ReadOnly Property EhTexto As Boolean
        Get
            Return Nome.Contains("char") OrElse Nome.Contains("text")
        End Get
    End Property

    ReadOnly Property EhNumero As Boolean
        Get
            Return {"int", "bigint", "smallint", "tinyint", "bit", "decimal", "float", "real"}.Contains(Nome)
        End Get
    End Property
End Class

''' <summary>A result column as SQL Server would describe it; Tipo is Nothing when unknown.</summary>
Public Class ColunaSql
    Public Nome As String
    Public Tipo As TipoSql

    Sub New(nome As String, tipo As TipoSql)
        Me.Nome = nome
        Me.Tipo = tipo
    End Sub
End Class

''' <summary>One statement translated for SQLite.</summary>
Public Class Traducao
    Public Sql As String
    ''' <summary>Parameter names (lower case, with @) the statement uses.</summary>
    Public Parametros As New List(Of String)
    ''' <summary>The columns of a SELECT, or Nothing when they cannot be told from the text.</summary>
    Public Colunas As List(Of ColunaSql)
    ''' <summary>The DONE token's command: &amp;HC1 SELECT, &amp;HC3 INSERT, &amp;HC4 DELETE, &amp;HC5 UPDATE, 0 other.</summary>
    Public Comando As Integer
    ''' <summary>True for statements that change the schema (the column cache is then cleared).</summary>
    Public Ddl As Boolean
    ''' <summary>True for statements with nothing to do here (CREATE DATABASE).</summary>
    Public Ignorar As Boolean
End Class

Public Class TSql

    Private Shared ReadOnly Fronteiras As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "AND", "OR", "NOT", "WHEN", "THEN", "ELSE", "END", "AS", "ON", "WHERE", "FROM", "SELECT", "DISTINCT",
        "BY", "IS", "IN", "LIKE", "BETWEEN", "SET", "VALUES", "JOIN", "HAVING", "CASE", "ORDER", "GROUP", "ASC",
        "DESC", "INNER", "LEFT", "RIGHT", "FULL", "OUTER", "CROSS", "UNION", "TOP", "INTO", "UPDATE", "INSERT",
        "DELETE", "LIMIT", "NULL", "EXISTS", "ALL", "COLLATE"}

    Private Shared ReadOnly Comparacoes As String() = {"=", "<>", "!=", "<", ">", "<=", ">=", ",", ";"}

    ''' <summary>Column types of a table (SQLite name), from the schema; Nothing for an unknown table.</summary>
    Private ReadOnly colunasDaTabela As Func(Of String, List(Of ColunaSql))
    Private aliases As Dictionary(Of String, String)

    Sub New(colunasDaTabela As Func(Of String, List(Of ColunaSql)))
        Me.colunasDaTabela = colunasDaTabela
    End Sub

#Region "Tokens"

    ''' <summary>Splits a batch into tokens and groups, joining qualified names.</summary>
    Shared Function Analisar(sql As String) As List(Of Simbolo)
        Dim simbolos As New List(Of Simbolo)
        Dim i = 0
        While i < sql.Length
            Dim c = sql(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                While i < sql.Length AndAlso sql(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "*"c Then
                Dim fim = sql.IndexOf("*/", i + 2)
                i = If(fim < 0, sql.Length, fim + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                Dim sb As New StringBuilder
                i += 1
                Do
                    If i >= sql.Length Then Throw New ErroSql(105, "Unclosed quotation mark after the character string '" & sb.ToString & "'.")
                    If sql(i) = "'"c Then
                        If i + 1 < sql.Length AndAlso sql(i + 1) = "'"c Then
                            sb.Append("'"c) : i += 2
                        Else
                            i += 1 : Exit Do
                        End If
                    Else
                        sb.Append(sql(i)) : i += 1
                    End If
                Loop
                simbolos.Add(New Simbolo(TipoSimbolo.Texto, sb.ToString))
            ElseIf c = "["c OrElse c = """"c Then
                Dim fecha = If(c = "["c, "]"c, """"c)
                ' The name ends at the first closing bracket or quote, so a doubled "]]" or """"
                ' inside it is not read as an escaped character, unlike SQL Server.
                Dim fim = sql.IndexOf(fecha, i + 1)
                If fim < 0 Then Throw New ErroSql(105, "Unclosed quotation mark before the character string '" & sql.Substring(i) & "'.")
                simbolos.Add(New Simbolo(TipoSimbolo.Nome, sql.Substring(i + 1, fim - i - 1)) With {.Citado = True})
                i = fim + 1
            ElseIf c = "@"c Then
                Dim ini = i
                i += 1
                While i < sql.Length AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse "_@#$".Contains(sql(i))) : i += 1 : End While
                simbolos.Add(New Simbolo(TipoSimbolo.Parametro, sql.Substring(ini, i - ini)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < sql.Length AndAlso Char.IsDigit(sql(i + 1))) Then
                ' A number ends at the first letter, so "12AND" is 12 followed by AND, as in SQL Server.
                Dim m = Regex.Match(sql.Substring(i), "^\d*\.?\d*(?:[eE][+-]?\d+)?")
                simbolos.Add(New Simbolo(TipoSimbolo.Numero, m.Value))
                i += m.Length
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                Dim ini = i
                While i < sql.Length AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse "_#$@".Contains(sql(i))) : i += 1 : End While
                simbolos.Add(New Simbolo(TipoSimbolo.Nome, sql.Substring(ini, i - ini)))
            Else
                Dim dois = If(i + 1 < sql.Length, sql.Substring(i, 2), "")
                If {"<>", "<=", ">=", "!=", "||"}.Contains(dois) Then
                    simbolos.Add(New Simbolo(TipoSimbolo.Operador, dois)) : i += 2
                Else
                    simbolos.Add(New Simbolo(TipoSimbolo.Operador, c.ToString)) : i += 1
                End If
            End If
        End While

        ' Qualified names: a.b, [a].[b].c, alias.*
        Dim juntos As New List(Of Simbolo)
        For Each s In simbolos
            Dim n = juntos.Count
            If n >= 2 AndAlso juntos(n - 1).EhOperador(".") AndAlso juntos(n - 2).Tipo = TipoSimbolo.Nome AndAlso
               (s.Tipo = TipoSimbolo.Nome OrElse s.EhOperador("*")) Then
                Dim nome = juntos(n - 2)
                juntos.RemoveAt(n - 1)
                nome.Qualificador.Add(nome.Valor)
                nome.Valor = s.Valor
                nome.Citado = s.Citado
            Else
                juntos.Add(s)
            End If
        Next

        ' Parentheses
        Dim pilha As New Stack(Of List(Of Simbolo))
        Dim atual As New List(Of Simbolo)
        For Each s In juntos
            If s.EhOperador("(") Then
                Dim g As New Simbolo(TipoSimbolo.Grupo, "")
                atual.Add(g)
                pilha.Push(atual)
                atual = g.Filhos
            ElseIf s.EhOperador(")") Then
                If pilha.Count = 0 Then Throw New ErroSql(102, "Incorrect syntax near ')'.")
                atual = pilha.Pop()
            Else
                atual.Add(s)
            End If
        Next
        If pilha.Count > 0 Then Throw New ErroSql(102, "Incorrect syntax near '('.")
        Return atual
    End Function

    ''' <summary>Writes tokens back as SQLite text.</summary>
    Shared Function Escrever(lista As List(Of Simbolo)) As String
        Dim sb As New StringBuilder
        For Each s In lista
            If sb.Length > 0 AndAlso Not s.EhOperador(",") Then sb.Append(" "c)
            Select Case s.Tipo
                Case TipoSimbolo.Grupo
                    sb.Append("(").Append(Escrever(s.Filhos)).Append(")")
                Case TipoSimbolo.Texto
                    sb.Append("'").Append(s.Valor.Replace("'", "''")).Append("'")
                Case TipoSimbolo.Nome
                    If s.Qualificador.Count >= 2 OrElse (s.Qualificador.Count = 1 AndAlso s.Qualificador(0).Equals("dbo", StringComparison.OrdinalIgnoreCase)) Then
                        sb.Append(Citar(s.NomeTabela))
                    Else
                        For Each q In s.Qualificador
                            sb.Append(Citar(q)).Append(".")
                        Next
                        sb.Append(If(s.Citado, Citar(s.Valor), s.Valor))
                    End If
                Case Else
                    sb.Append(s.Valor)
            End Select
        Next
        Return sb.ToString
    End Function

    Private Shared Function Citar(nome As String) As String
        If nome = "*" Then Return nome
        Return "[" & nome & "]"
    End Function

    Private Shared Function DividirEm(lista As List(Of Simbolo), separador As Func(Of Simbolo, Boolean)) As List(Of List(Of Simbolo))
        Dim partes As New List(Of List(Of Simbolo)) From {New List(Of Simbolo)}
        For Each s In lista
            If separador(s) Then
                partes.Add(New List(Of Simbolo))
            Else
                partes(partes.Count - 1).Add(s)
            End If
        Next
        Return partes
    End Function

#End Region

    ''' <summary>Translates one batch into its statements (split at ";").</summary>
    Function Traduzir(lote As String) As List(Of Traducao)
        Dim traducoes As New List(Of Traducao)
        ' Statements are split only at ";", so two statements in one batch without a semicolon
        ' become a single translation; SQL Server does not need the separator.
        For Each comando In DividirEm(Analisar(lote), Function(s) s.EhOperador(";"))
            If comando.Count > 0 Then traducoes.Add(TraduzirComando(comando))
        Next
        Return traducoes
    End Function

    Private Function TraduzirComando(comando As List(Of Simbolo)) As Traducao
        Dim t As New Traducao
        aliases = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        RegistrarTabelas(comando)
        Dim primeiro = comando(0)
        If primeiro.Eh("SELECT") Then
            t.Comando = &HC1
            t.Colunas = ColunasDoSelect(comando)
        ElseIf primeiro.Eh("INSERT") Then
            t.Comando = &HC3
        ElseIf primeiro.Eh("UPDATE") Then
            t.Comando = &HC5
        ElseIf primeiro.Eh("DELETE") Then
            t.Comando = &HC4
        ElseIf primeiro.Eh("CREATE") AndAlso comando.Count > 1 AndAlso comando(1).Eh("DATABASE") Then
            ' CREATE DATABASE is skipped with no effect, where SQL Server would create the
            ' database.
            t.Ignorar = True
        ElseIf primeiro.Eh("CREATE") OrElse primeiro.Eh("ALTER") OrElse primeiro.Eh("DROP") Then
            t.Ddl = True
            ReescreverDdl(comando)
        End If
        Reescrever(comando, t)
        t.Sql = Escrever(comando)
        Return t
    End Function

#Region "Rewriting"

    Private Sub Reescrever(lista As List(Of Simbolo), t As Traducao)
        For Each s In lista
            If s.Tipo = TipoSimbolo.Grupo Then Reescrever(s.Filhos, t)
        Next

        Dim i = 0
        While i < lista.Count
            Dim s = lista(i)
            Dim chamada = s.Tipo = TipoSimbolo.Nome AndAlso Not s.Citado AndAlso s.Qualificador.Count = 0 AndAlso
                i + 1 < lista.Count AndAlso lista(i + 1).Tipo = TipoSimbolo.Grupo
            Select Case s.Tipo
                Case TipoSimbolo.Parametro
                    s.Valor = s.Valor.ToLowerInvariant
                    If Not t.Parametros.Contains(s.Valor) Then t.Parametros.Add(s.Valor)
                Case TipoSimbolo.Texto
                    Dim data = Banco.DataCanonica(s.Valor)
                    If data IsNot Nothing Then s.Valor = data
            End Select
            If chamada AndAlso s.Eh("ISNULL") Then
                s.Valor = "ifnull"
            ElseIf chamada AndAlso s.Eh("RIGHT") Then
                s.Valor = "tsql_right"
            ElseIf chamada AndAlso s.Eh("DATEDIFF") Then
                s.Valor = "tsql_datediff"
                Dim unidade = lista(i + 1).Filhos.FirstOrDefault
                If unidade IsNot Nothing AndAlso unidade.Tipo = TipoSimbolo.Nome Then
                    unidade.Tipo = TipoSimbolo.Texto
                    unidade.Qualificador.Clear()
                End If
            ElseIf chamada AndAlso s.Eh("CONVERT") Then
                ' CONVERT(type, x [, style]) -> CAST(x AS TEXT|INTEGER|REAL); a text CAST keeps TEXT
                ' affinity, so comparing it with a number works as in SQL Server.
                Dim args = DividirEm(lista(i + 1).Filhos, Function(x) x.EhOperador(","))
                ' A third CONVERT argument, the style, is dropped, so date and number format
                ' styles do nothing here, unlike SQL Server.
                Dim tipo = TipoSql.Ler(Escrever(args(0)))
                Dim alvo = If(tipo Is Nothing, Nothing, If(tipo.EhTexto, "TEXT", If({"int", "bigint", "smallint", "tinyint", "bit"}.Contains(tipo.Nome), "INTEGER", If(tipo.EhNumero, "REAL", Nothing))))
                Dim corpo = If(args.Count > 1, args(1), New List(Of Simbolo))
                ' For a target that is neither text nor numeric, such as datetime, only the
                ' parenthesised expression is kept and nothing is converted, while SQL Server
                ' would convert it.
                If alvo Is Nothing Then
                    s.Valor = ""
                    lista(i + 1).Filhos = corpo
                Else
                    s.Valor = "CAST"
                    corpo.Add(New Simbolo(TipoSimbolo.Nome, "AS"))
                    corpo.Add(New Simbolo(TipoSimbolo.Nome, alvo))
                    lista(i + 1).Filhos = corpo
                End If
            ElseIf s.Eh("TOP") AndAlso i + 1 < lista.Count AndAlso i > 0 AndAlso (lista(i - 1).Eh("SELECT") OrElse lista(i - 1).Eh("DISTINCT")) Then
                ' SELECT TOP n ... -> SELECT ... LIMIT n (at the end of the same query)
                Dim n = lista(i + 1)
                If n.Tipo = TipoSimbolo.Grupo Then n = n.Filhos(0)
                lista.RemoveRange(i, 2)
                lista.Add(New Simbolo(TipoSimbolo.Nome, "LIMIT"))
                lista.Add(n)
                Continue While
            End If
            i += 1
        End While
        ConcatenarTextos(lista)
    End Sub

    ''' <summary>
    ''' "+" between texts becomes "||": a chain of operands joined by "+" in which any operand is
    ''' text (a literal, CONVERT to a text type, RIGHT, a text column ...) is written
    ''' CAST(a || b || ... AS TEXT).
    ''' </summary>
    Private Sub ConcatenarTextos(lista As List(Of Simbolo))
        Dim ini = 0
        Dim i = 0
        While i <= lista.Count
            Dim fronteira = i = lista.Count
            If Not fronteira Then
                Dim s = lista(i)
                If s.Eh("CASE") Then
                    i = FimDoCase(lista, i) + 1
                    Continue While
                End If
                fronteira = (s.Tipo = TipoSimbolo.Operador AndAlso Comparacoes.Contains(s.Valor)) OrElse
                    (s.Tipo = TipoSimbolo.Nome AndAlso Not s.Citado AndAlso s.Qualificador.Count = 0 AndAlso Fronteiras.Contains(s.Valor))
            End If
            If fronteira Then
                If i > ini AndAlso EncadearTexto(lista, ini, i) Then
                    i = ini + 2
                    ini = i
                    Continue While
                End If
                ini = i + 1
            End If
            i += 1
        End While
    End Sub

    Private Function EncadearTexto(lista As List(Of Simbolo), ini As Integer, fim As Integer) As Boolean
        Dim trecho = lista.GetRange(ini, fim - ini)
        If Not trecho.Any(Function(s) s.EhOperador("+")) Then Return False
        Dim operandos = DividirEm(trecho, Function(s) s.EhOperador("+"))
        ' One text operand makes the whole "+" chain a concatenation; SQL Server follows type
        ' precedence instead, so 'a' + 1 tries to convert 'a' to int.
        If Not operandos.Any(Function(o) o.Count > 0 AndAlso EhOperandoTexto(o)) Then Return False
        For Each s In trecho
            If s.EhOperador("+") Then s.Valor = "||"
        Next
        trecho.Add(New Simbolo(TipoSimbolo.Nome, "AS"))
        trecho.Add(New Simbolo(TipoSimbolo.Nome, "TEXT"))
        Dim grupo As New Simbolo(TipoSimbolo.Grupo, "")
        grupo.Filhos = trecho
        lista.RemoveRange(ini, fim - ini)
        lista.Insert(ini, New Simbolo(TipoSimbolo.Nome, "CAST"))
        lista.Insert(ini + 1, grupo)
        Return True
    End Function

    ''' <summary>Tells a text operand after its own rewriting (CAST ... AS TEXT, tsql_right, a literal, a text column).</summary>
    Private Function EhOperandoTexto(operando As List(Of Simbolo)) As Boolean
        If operando.Count = 2 AndAlso operando(0).Eh("CAST") AndAlso operando(1).Tipo = TipoSimbolo.Grupo Then
            Return operando(1).Filhos.LastOrDefault?.Eh("TEXT")
        End If
        If operando.Count = 2 AndAlso operando(0).Eh("tsql_right") Then Return True
        Dim tipo = Inferir(operando)
        Return tipo IsNot Nothing AndAlso tipo.EhTexto
    End Function

    Private Shared Function FimDoCase(lista As List(Of Simbolo), ini As Integer) As Integer
        Dim nivel = 0
        For i = ini To lista.Count - 1
            If lista(i).Eh("CASE") Then nivel += 1
            If lista(i).Eh("END") Then
                nivel -= 1
                If nivel = 0 Then Return i
            End If
        Next
        Return lista.Count - 1
    End Function

    ''' <summary>
    ''' CREATE TABLE / ALTER TABLE ADD: "int IDENTITY(1,1)" becomes "INTEGER PRIMARY KEY AUTOINCREMENT",
    ''' "(max)" becomes "(-1)", text columns get the TSQL collation (case-insensitive, trailing
    ''' spaces ignored) and numeric columns a CHECK that their values convert.
    ''' </summary>
    Private Sub ReescreverDdl(comando As List(Of Simbolo))
        If comando.Count > 2 AndAlso comando(0).Eh("CREATE") AndAlso comando(1).Eh("TABLE") Then
            Dim definicao = comando.FirstOrDefault(Function(s) s.Tipo = TipoSimbolo.Grupo)
            If definicao Is Nothing Then Return
            Dim colunas = DividirEm(definicao.Filhos, Function(s) s.EhOperador(","))
            definicao.Filhos.Clear()
            For Each col In colunas
                If definicao.Filhos.Count > 0 Then definicao.Filhos.Add(New Simbolo(TipoSimbolo.Operador, ","))
                definicao.Filhos.AddRange(ReescreverColuna(col))
            Next
        ElseIf comando.Count > 3 AndAlso comando(0).Eh("ALTER") AndAlso comando(1).Eh("TABLE") AndAlso comando(3).Eh("ADD") Then
            ' Everything after ADD is taken as a single column, while SQL Server accepts several
            ' comma-separated column definitions after one ADD.
            Dim col = ReescreverColuna(comando.GetRange(4, comando.Count - 4))
            comando.RemoveRange(4, comando.Count - 4)
            If col.Count > 0 AndAlso Not col(0).Eh("COLUMN") Then comando.Add(New Simbolo(TipoSimbolo.Nome, "COLUMN"))
            comando.AddRange(col)
        End If
    End Sub

    Private Shared Function ReescreverColuna(col As List(Of Simbolo)) As List(Of Simbolo)
        If col.Count < 2 OrElse {"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK"}.Any(Function(p) col(0).Eh(p)) Then Return col
        Dim tipoPos = 1
        Dim fimTipo = tipoPos
        If fimTipo + 1 < col.Count AndAlso col(fimTipo + 1).Tipo = TipoSimbolo.Grupo Then
            fimTipo += 1
            For Each s In col(fimTipo).Filhos
                If s.Eh("MAX") Then
                    s.Tipo = TipoSimbolo.Numero
                    s.Valor = "-1"
                End If
            Next
        End If
        Dim tipo = TipoSql.Ler(col(tipoPos).Valor)
        Dim identidade = col.FindIndex(Function(s) s.Eh("IDENTITY"))
        If identidade > 0 Then
            ' The IDENTITY seed and increment are dropped along with their group, and the column
            ' also becomes the primary key, which SQL Server's IDENTITY does not imply.
            col.RemoveAt(identidade)
            If identidade < col.Count AndAlso col(identidade).Tipo = TipoSimbolo.Grupo Then col.RemoveAt(identidade)
            col(tipoPos).Valor = "INTEGER"
            col.Insert(fimTipo + 1, New Simbolo(TipoSimbolo.Nome, "PRIMARY"))
            col.Insert(fimTipo + 2, New Simbolo(TipoSimbolo.Nome, "KEY"))
            col.Insert(fimTipo + 3, New Simbolo(TipoSimbolo.Nome, "AUTOINCREMENT"))
        ElseIf tipo IsNot Nothing AndAlso tipo.EhTexto Then
            col.Insert(fimTipo + 1, New Simbolo(TipoSimbolo.Nome, "COLLATE"))
            col.Insert(fimTipo + 2, New Simbolo(TipoSimbolo.Nome, "TSQL"))
        ElseIf tipo IsNot Nothing AndAlso tipo.EhNumero Then
            ' A value that does not convert to the type is refused on INSERT and UPDATE (Banco's tsql_converte).
            col.Add(New Simbolo(TipoSimbolo.Operador, "CHECK (tsql_converte(" & Escrever(col.GetRange(0, 1)) & ", '" & Escrever(col.GetRange(tipoPos, fimTipo - tipoPos + 1)) & "'))"))
        End If
        Return col
    End Function

#End Region

#Region "Result columns and types"

    ''' <summary>Every FROM/JOIN/UPDATE/INTO table of the statement (any depth), by alias and by name.</summary>
    Private Sub RegistrarTabelas(lista As List(Of Simbolo))
        For i = 0 To lista.Count - 1
            Dim s = lista(i)
            If s.Tipo = TipoSimbolo.Grupo Then
                RegistrarTabelas(s.Filhos)
            ElseIf (s.Eh("FROM") OrElse s.Eh("JOIN") OrElse s.Eh("UPDATE") OrElse s.Eh("INTO")) AndAlso i + 1 < lista.Count AndAlso lista(i + 1).Tipo = TipoSimbolo.Nome Then
                Dim tabela = lista(i + 1).NomeTabela
                aliases(tabela) = tabela
                Dim j = i + 2
                If j < lista.Count AndAlso lista(j).Eh("AS") Then j += 1
                If j < lista.Count AndAlso lista(j).Tipo = TipoSimbolo.Nome AndAlso lista(j).Qualificador.Count = 0 AndAlso
                   (lista(j).Citado OrElse Not (Fronteiras.Contains(lista(j).Valor) OrElse lista(j).Eh("WITH") OrElse lista(j).Eh("SET"))) Then
                    aliases(lista(j).Valor) = tabela
                End If
            End If
        Next
    End Sub

    ''' <summary>The columns of the outer SELECT: the alias, or the column name as the query spells it, or "".</summary>
    Private Function ColunasDoSelect(comando As List(Of Simbolo)) As List(Of ColunaSql)
        Dim i = 1
        If i < comando.Count AndAlso (comando(i).Eh("DISTINCT") OrElse comando(i).Eh("ALL")) Then i += 1
        If i < comando.Count AndAlso comando(i).Eh("TOP") Then i += 2
        Dim fim = comando.FindIndex(i, Function(s) s.Eh("FROM") OrElse s.Eh("INTO"))
        If fim < 0 Then fim = comando.Count
        Dim tabelasDoFrom As New List(Of String)
        For j = fim To comando.Count - 2
            If (comando(j).Eh("FROM") OrElse comando(j).Eh("JOIN")) AndAlso comando(j + 1).Tipo = TipoSimbolo.Nome Then tabelasDoFrom.Add(comando(j + 1).NomeTabela)
        Next
        Dim colunas As New List(Of ColunaSql)
        For Each item In DividirEm(comando.GetRange(i, fim - i), Function(s) s.EhOperador(","))
            If item.Count = 0 Then Return Nothing
            Dim ultimo = item(item.Count - 1)
            If item.Count = 1 AndAlso ultimo.Valor = "*" Then
                Dim tabelas = If(ultimo.Qualificador.Count > 0, {TabelaDe(ultimo.Qualificador.Last)}.ToList, tabelasDoFrom)
                For Each tabela In tabelas
                    Dim cols = colunasDaTabela(tabela)
                    If cols Is Nothing Then Return Nothing
                    colunas.AddRange(cols)
                Next
                Continue For
            End If
            Dim nome = ""
            Dim expressao = item
            If item.Count >= 3 AndAlso item(item.Count - 2).Eh("AS") AndAlso (ultimo.Tipo = TipoSimbolo.Nome OrElse ultimo.Tipo = TipoSimbolo.Texto) Then
                nome = ultimo.Valor
                expressao = item.GetRange(0, item.Count - 2)
            ElseIf item.Count >= 2 AndAlso ultimo.Tipo = TipoSimbolo.Nome AndAlso ultimo.Qualificador.Count = 0 AndAlso
                   Not Fronteiras.Contains(ultimo.Valor) AndAlso item(item.Count - 2).Tipo <> TipoSimbolo.Operador Then
                nome = ultimo.Valor
                expressao = item.GetRange(0, item.Count - 1)
            ElseIf item.Count = 1 AndAlso ultimo.Tipo = TipoSimbolo.Nome Then
                nome = ultimo.Valor
            End If
            colunas.Add(New ColunaSql(nome, Inferir(expressao)))
        Next
        Return colunas
    End Function

    Private Function TabelaDe(nomeOuAlias As String) As String
        Dim t As String = Nothing
        If aliases.TryGetValue(nomeOuAlias, t) Then Return t
        Return nomeOuAlias
    End Function

    Private Function TipoDaColuna(s As Simbolo) As TipoSql
        Dim tabelas As IEnumerable(Of String)
        If s.Qualificador.Count > 0 Then
            tabelas = {TabelaDe(s.Qualificador.Last)}
        Else
            tabelas = aliases.Values.Distinct
        End If
        For Each t In tabelas
            Dim col = colunasDaTabela(t)?.FirstOrDefault(Function(c) c.Nome.Equals(s.Valor, StringComparison.OrdinalIgnoreCase))
            If col IsNot Nothing Then Return col.Tipo
        Next
        Return Nothing
    End Function

    ''' <summary>The SQL Server type of an expression, as far as the program's statements need it.</summary>
    Function Inferir(expressao As List(Of Simbolo)) As TipoSql
        Dim operandos = DividirEm(expressao, Function(s) s.Tipo = TipoSimbolo.Operador AndAlso {"+", "-", "*", "/", "%", "||"}.Contains(s.Valor))
        Dim resultado As TipoSql = Nothing
        For Each op In operandos
            If op.Count = 0 Then Continue For
            Dim tipo = InferirOperando(op)
            If tipo Is Nothing Then Continue For
            If resultado Is Nothing Then
                resultado = tipo
            ElseIf tipo.EhTexto OrElse resultado.EhTexto Then
                ' Text combined with a number gives nvarchar here; SQL Server gives the operand
                ' type of higher precedence, which is the number.
                resultado = New TipoSql("nvarchar", tamanho:=4000)
            ElseIf tipo.Nome = "float" OrElse resultado.Nome = "float" Then
                resultado = New TipoSql("float")
            ElseIf tipo.Nome = "decimal" OrElse resultado.Nome = "decimal" Then
                ' Any operator on decimals keeps the larger scale at precision 38; SQL Server
                ' works out precision and scale per operator, so for example a product's scale is
                ' the sum of both scales.
                resultado = New TipoSql("decimal", 38, Math.Max(tipo.Escala, resultado.Escala))
            End If
        Next
        If operandos.Count > 1 AndAlso resultado IsNot Nothing AndAlso resultado.Nome = "decimal" Then resultado = New TipoSql("decimal", 38, resultado.Escala)
        Return resultado
    End Function

    Private Function InferirOperando(op As List(Of Simbolo)) As TipoSql
        Dim s = op(0)
        If s.Eh("CASE") Then
            ' The type of the first THEN (or ELSE) value that has one.
            Dim nivel = 0
            Dim ini = -1
            For i = 0 To op.Count - 1
                If op(i).Eh("CASE") Then nivel += 1
                If op(i).Eh("END") Then nivel -= 1
                ' A CASE takes the type of the first branch whose type is known; SQL Server uses
                ' the highest-precedence type among all branches.
                If nivel = 1 AndAlso (op(i).Eh("THEN") OrElse op(i).Eh("ELSE")) Then
                    ini = i + 1
                ElseIf ini >= 0 AndAlso nivel <= 1 AndAlso (op(i).Eh("WHEN") OrElse op(i).Eh("ELSE") OrElse op(i).Eh("END")) Then
                    Dim tipo = Inferir(op.GetRange(ini, i - ini))
                    If tipo IsNot Nothing Then Return tipo
                    ini = If(op(i).Eh("ELSE"), i + 1, -1)
                End If
            Next
            Return Nothing
        End If
        Select Case s.Tipo
            Case TipoSimbolo.Texto
                ' Every string literal is nvarchar(4000), including one without N, which SQL
                ' Server types as varchar of the literal's length.
                Return New TipoSql("nvarchar", tamanho:=4000)
            Case TipoSimbolo.Numero
                If s.Valor.Contains("."c) Then
                    Dim escala = s.Valor.Length - s.Valor.IndexOf("."c) - 1
                    Return New TipoSql("decimal", Math.Max(s.Valor.Length - 1, 1), escala)
                End If
                ' A number without a point is always int here, even beyond int's range or with an
                ' exponent; SQL Server types such literals as decimal and float.
                Return New TipoSql("int")
            Case TipoSimbolo.Grupo
                If s.Filhos.Count > 0 AndAlso s.Filhos(0).Eh("SELECT") Then
                    Dim cols = ColunasDoSelect(s.Filhos)
                    Return If(cols Is Nothing OrElse cols.Count = 0, Nothing, cols(0).Tipo)
                End If
                Return Inferir(s.Filhos)
            Case TipoSimbolo.Nome
                If op.Count > 1 AndAlso op(1).Tipo = TipoSimbolo.Grupo AndAlso s.Qualificador.Count = 0 Then
                    Return InferirFuncao(s.Valor.ToUpperInvariant, op(1).Filhos)
                End If
                If s.Eh("NULL") Then Return Nothing
                Return TipoDaColuna(s)
        End Select
        Return Nothing
    End Function

    Private Function InferirFuncao(nome As String, argumentos As List(Of Simbolo)) As TipoSql
        Dim args = DividirEm(argumentos, Function(x) x.EhOperador(","))
        Select Case nome
            Case "COUNT", "YEAR", "MONTH", "DAY", "DATEDIFF", "TSQL_DATEDIFF", "LEN", "DATEPART", "CHARINDEX"
                Return New TipoSql("int")
            Case "COUNT_BIG"
                Return New TipoSql("bigint")
            Case "SUM", "AVG"
                Dim tipo = Inferir(args.Last)
                If tipo IsNot Nothing AndAlso tipo.Nome = "decimal" Then Return New TipoSql("decimal", 38, tipo.Escala)
                If tipo IsNot Nothing AndAlso {"smallint", "tinyint", "bit"}.Contains(tipo.Nome) Then Return New TipoSql("int")
                Return tipo
            Case "MAX", "MIN"
                Return Inferir(args.Last)
            Case "ISNULL", "IFNULL", "COALESCE"
                ' The first argument with a known type wins; SQL Server's ISNULL takes the first
                ' argument's type, and its COALESCE takes the highest-precedence type.
                For Each a In args
                    Dim tipo = Inferir(a)
                    If tipo IsNot Nothing Then Return tipo
                Next
                Return Nothing
            Case "CONVERT"
                Return TipoSql.Ler(Escrever(args(0)))
            Case "CAST"
                Dim posAs = argumentos.FindLastIndex(Function(x) x.Eh("AS"))
                Return If(posAs < 0, Nothing, TipoSql.Ler(Escrever(argumentos.GetRange(posAs + 1, argumentos.Count - posAs - 1))))
            Case "RIGHT", "TSQL_RIGHT", "LEFT", "SUBSTRING", "LTRIM", "RTRIM", "REPLACE", "UPPER", "LOWER", "STR"
                Return New TipoSql("nvarchar", tamanho:=4000)
            Case "GETDATE"
                Return New TipoSql("datetime")
        End Select
        Return Nothing
    End Function

#End Region

End Class

''' <summary>A SQL Server error: number, message; sent to the client as an ERROR token.</summary>
Public Class ErroSql
    Inherits Exception
    Public Numero As Integer

    Sub New(numero As Integer, mensagem As String)
        MyBase.New(mensagem)
        Me.Numero = numero
    End Sub
End Class
