Public Class AtoNormativo
    Public Property Image As Image = My.Resources.warning
    Public Property Municipio As String
    Public Property NomeEntidade As String
    Public Property Numero As String
    Public Property Ano As String
    Public Property TipoNorma As String
    ''' <summary>
    ''' Both dates hold the CSV cell text, or the database datetime until LerBase turns it into
    ''' short date text.
    ''' </summary>
    Public Property DataPublicacao As Object
    Public Property DataVigencia As Object
    Public Property Status As Integer
    Public Property StatusDescricao As String
End Class
