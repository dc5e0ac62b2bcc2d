Public Class HistoricoVaga
    Public Property Image As Image = My.Resources.warning
    Public Property Municipio As String
    Public Property CodigoEntidade As String
    Public Property NomeEntidade As String
    Public Property CodigoCargo As String
    Public Property CodigoTCE As String
    Public Property NomeCargo As String
    Public Property Alteracao As String
    Public Property Quantidade As String
    ''' <summary>
    ''' The CSV cell text, or the database datetime until LerBase turns it into short date text.
    ''' </summary>
    Public Property Data As Object
    Public Property Fundamento As String
    Public Property Ato As String
    Public Property Ano As String
    Public Property TipoNorma As String
    Public Property Status As Integer
    Public Property StatusDescricao As String
End Class
