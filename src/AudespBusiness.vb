' Reads and writes the TbAudesp settings rows of the current company and firm, taken from CadSis,
' using Dapper queries on the inherited banco connection. Every statement filters on, or stores,
' CODEMP and Codfirma, so all work is scoped to that pair. Failures are caught and turned into
' False, Nothing or 1 instead of being thrown.
Imports Dapper
Public Class AudespBusiness
    Inherits Connection

    Public Function VerificaTabelaTbAudesp() As Boolean

        Try
            Dim quantidade = banco.Query(Of Integer)("SELECT COUNT(*) FROM TbAudesp WHERE CODEMP = @empresa AND Codfirma = @firma", New With {.empresa = CadSis.CodEmp, .firma = CadSis.CodFirma}).FirstOrDefault()
            ' Nothing for an Integer is 0, so this is True only when at least one row matches. An
            ' error such as a missing table also yields False, the same as having no rows.
            Return quantidade <> Nothing
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function AlteraTableTbAudesp() As Boolean
        Try
            ' If the database rejects the statement, for example because the column already
            ' exists, the catch returns False.
            banco.Execute("ALTER TABLE TbAudesp ADD CaminhoXSD nvarchar (255)")
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function GetLast() As Audesp
        Try
            Dim consulta_SQL As String = "SELECT Codigo, NomeEntidade, TipoEntidade, CadastroEntidade, GeraFirma, GeraFirmaVerba, CaminhoXSD FROM TbAudesp WHERE CODEMP = @empresa AND Codfirma = @firma"
            ' With no rows, First throws, so the catch shows the message and returns Nothing.
            ' There is no ORDER BY, so with several rows the one returned is not fixed.
            Return banco.Query(Of Audesp)(consulta_SQL, New With {.empresa = CadSis.CodEmp, .firma = CadSis.CodFirma}).First
        Catch ex As Exception
            MsgBox("Erro ao carregar último registro!", MsgBoxStyle.Information)
            Return Nothing
        End Try
    End Function

    Public Function List() As List(Of Audesp)
        Try
            Return banco.Query(Of Audesp)("SELECT Codigo, NomeEntidade, TipoEntidade, CadastroEntidade, GeraFirma, GeraFirmaVerba, caminhoXSD FROM TbAudesp WHERE CODEMP = @empresa AND Codfirma = @firma", New With {.empresa = CadSis.CodEmp, .firma = CadSis.CodFirma}).ToList()
        Catch ex As Exception
            ' A query with no rows gives an empty list, while an error gives Nothing, so callers
            ' must handle both.
            Return Nothing
        End Try
    End Function

    Public Function Insert(audesp As Audesp) As Boolean
        Try
            ' The Audesp properties supply @Codigo through @CaminhoXSD. empresa and firma are
            ' added separately because they come from CadSis, not from the object.
            Dim parametros As New DynamicParameters(audesp)
            parametros.Add("empresa", CadSis.CodEmp)
            parametros.Add("firma", CadSis.CodFirma)
            banco.Execute("INSERT INTO TbAudesp (CODEMP,CodFirma, Codigo, TipoEntidade, NomeEntidade, CadastroEntidade,GeraFirma, GeraFirmaVerba, CaminhoXSD) VALUES(@empresa, @firma,@Codigo, @TipoEntidade, @NomeEntidade, @CadastroEntidade,@GeraFirma, @GeraFirmaVerba, @CaminhoXSD)", parametros)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function Update(audesp As Audesp) As Boolean
        Try
            Dim parametros As New DynamicParameters(audesp)
            parametros.Add("empresa", CadSis.CodEmp)
            parametros.Add("firma", CadSis.CodFirma)
            ' The WHERE clause matches only company and firm, so every matching row gets these
            ' values, Codigo included. True is returned even when no row matched.
            banco.Execute("UPDATE TbAudesp SET Codigo = @Codigo, TipoEntidade = @TipoEntidade, NomeEntidade = @NomeEntidade, CadastroEntidade = @CadastroEntidade, GeraFirma = @GeraFirma, GeraFirmaVerba = @GeraFirmaVerba, CaminhoXSD = @CaminhoXSD WHERE CODEMP = @empresa and  CODFIRMA = @firma", parametros)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Function VerificaDados(audesp As Audesp) As Integer
        Try
            Return banco.Query(Of Integer)("SELECT COUNT(*) FROM TbAudesp WHERE CODEMP = @empresa and Codfirma = @firma", New With {.empresa = CadSis.CodEmp, .firma = CadSis.CodFirma}).SingleOrDefault
        Catch ex As Exception
            MsgBox("Erro ao verificar os dados do Audesp!", MsgBoxStyle.Critical)
            ' On error this returns 1, the same value as a count of one existing row.
            Return 1
        End Try
    End Function

End Class
