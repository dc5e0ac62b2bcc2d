Public Class LotacaoAgentePublico
    Public Property Image As Image = My.Resources.warning
    Public Property Municipio As String
    Public Property Entidade As String
    Public Property Chapa As String
    Public Property NomeAgente As String
    Public Property CPF As String
    ''' <summary>
    ''' Both dates hold the CSV cell text, or the database datetime until LerBase turns it into
    ''' short date text.
    ''' </summary>
    Public Property DataExercicio As Object
    Public Property DataLotacao As Object
    Public Property CargoFuncao As String
    Public Property CodigoTCE As String
    Public Property NomeCargo As String
    Public Property NomeFuncao As String
    Public Property NomeCargoFuncao As String
    Public Property Status As Integer
    Public Property StatusDescricao As String
End Class
