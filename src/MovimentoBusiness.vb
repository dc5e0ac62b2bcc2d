' Lists the movements recorded for the current company, firm, year and month held in CadSis, each
' with a readable label built in SQL. Any failure is reported to the user in a message box.
Imports System.Data.OleDb
Imports DevExpress.XtraBars
Imports Dapper
Imports System.Data.SqlClient

Public Class MovimentoBusiness
    Inherits Connection
    Public Sub New()

    End Sub
    Public Function VerificaTipoCalculo()
        Try
            ' The label joins type id, description and movement id, so type 1 "Mensal" on movement
            ' 15 gives "1 - Mensal (15)". The INNER JOIN drops movements whose calculation type
            ' has no match.
            Dim sql = "SELECT CONVERT(varchar(10), M.IdTipoCalculo) + ' - ' + T.Descricao + ' (' + CONVERT(varchar(10), M.Id) + ')' as Descricao, MOVTO, M.IdTipoCalculo " &
                       "FROM Movimento M " &
                       "INNER JOIN TipoCalculo T ON T.id = M.idtipocalculo " &
                       "WHERE CodEmp = @Empresa AND codfirma = @Firma AND ano = @Ano AND mes = @Mes " &
                       "ORDER BY M.IdTipoCalculo"
            ' Dapper binds the anonymous object's members to the @ parameters and returns untyped
            ' rows.
            Dim movimentos = banco.Query(sql, New With _
                                          {.empresa = CadSis.CodEmp, .firma = CadSis.CodFirma, _
                                           .ano = CadSis.Ano, .mes = CadSis.Mes}).ToList
            Return movimentos
        Catch ex As Exception
            ' Any failure is shown and returns Nothing rather than an empty list, so callers must
            ' test for Nothing.
            MsgBox("Erro ao verificar os movimentos da folha!" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function
End Class
