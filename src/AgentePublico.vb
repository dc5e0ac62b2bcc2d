Public Class AgentePublico
    Public Property Image As Image = My.Resources.warning
    Public Property Municipio As String
    Public Property NomeEntidade As String
    Public Property Nome As String
    Public Property CPF As String
    Public Property PIS As String
    ''' <summary>
    ''' The CSV cell text, or the database datetime until LerBase turns it into short date text.
    ''' </summary>
    Public Property DataNascimento As Object
    Public Property Sexo As String
    Public Property Nacionalidade As String
    Public Property Escolaridade As String
    Public Property Especialidade As String
    Public Property Status As Integer
    Public Property StatusDescricao As String
End Class
