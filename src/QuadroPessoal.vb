' Holds one staff-table row per position: total, filled and unfilled vacancies, a numeric status
' with its text, and a warning image set when built.
Imports Dapper

Public Class QuadroPessoal

    Public Sub New()
        ' Only the image is preset, so Status starts at 0 and StatusDescricao at Nothing until
        ' assigned.
        Image = My.Resources.warning
    End Sub

    Public Property Image As Image
    Public Property Firma As String
    Public Property Municipio As String
    Public Property CodigoEntidade As String
    Public Property CodigoCargo As Integer
    Public Property CodigoTCE As String
    Public Property Codfunfirma1 As String
    Public Property NomeCargo As String
    Public Property VagasTotal As Integer
    Public Property VagasProvidas As Integer
    Public Property VagasNaoProvidas As Integer
    Public Property Status As Integer
    Public Property StatusDescricao As String

End Class
