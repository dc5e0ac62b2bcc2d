' Reads the company record and its crest image through Dapper queries on the inherited banco
' connection, turning any failure into Nothing.
Imports Dapper

Public Class FirmaBusiness
    Inherits Connection
    Public Function GetFirma() As Firma
        Try
            ' Column aliases map onto Firma properties, and FirstOrDefault yields Nothing when no
            ' row matches the CadSis company and period.
            Dim firma = banco.Query(Of Firma)("SELECT NOMFIRMA AS NOME, ENDER AS Endereco, Bairro, CIDADE, UF AS Estado, CEP, CGC AS CNPJ, DDDFONE AS Telefone, Ano, Numero, DDD, EMail,(select Brazao from Brazao) as Brazao FROM AFPAI02 WHERE CODEMP = @CodEmp AND CODFIRMA = @CodFirma AND ANO = @Ano AND MES = @Mes", New With {.CodEmp = CadSis.CodEmp, .CodFirma = CadSis.CodFirma, .Ano = CadSis.Ano, .Mes = CadSis.Mes}).FirstOrDefault()
            Return firma
        Catch ex As Exception
            MsgBox("Erro ao carregar firma!", MsgBoxStyle.Information)
            Return Nothing
        End Try
    End Function
    Public Function RetornaImagem() As String
        Try
            ' SingleOrDefault throws when there are several rows, so the catch below returns
            ' Nothing both for an empty table and for one with more than one row.
            Dim imagem = banco.Query(Of String)("SELECT img FROM BRAZAO").SingleOrDefault()
            Return imagem
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
