' Creates SQL Server connection objects from CadSis.StringConexao, storing one in banco when
' constructed.
Imports System.Data.SqlClient


Public Class Connection

    Public banco As SqlConnection

    Function SqlConn() As SqlConnection
        Try
            ' Returns a separate connection with a 99-second timeout, or Nothing if construction
            ' throws.
            Return New SqlConnection(CadSis.StringConexao & ";Connection Timeout=99")
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Sub New()
        banco = New SqlConnection(CadSis.StringConexao)
    End Sub

End Class
