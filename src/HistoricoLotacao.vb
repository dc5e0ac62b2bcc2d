Public Class HistoricoLotacao
    Public Property Image As Image = My.Resources.warning
    Public Property Municipio As String
    Public Property Entidade As String
    Public Property Chapa As String
    Public Property NomeAgente As String
    Public Property CPF As String
    ''' <summary>
    ''' The three dates hold the CSV cell text, or the database datetime until LerBase turns it
    ''' into short date text.
    ''' </summary>
    Public Property DataExercicio As Object
    Public Property DataLotacao As Object
    Public Property Data As Object
    Public Property CodEntidade As String
    Public Property CargoFuncao As String
    Public Property CodigoTCE As String
    Public Property NomeCargo As String
    Public Property NomeFuncao As String
    Public Property NomeCargoFuncao As String
    Public Property Status As Integer
    Public Property StatusDescricao As String
    Public Property Situacao As String
    Public Property CodigoMunicipioLotacao As String
    Public Property CodigoEntidadeLotacao As String
    Public Property TipoAposentadoria As String
    Public Property ExercicioAtividade As String
    Public Property FuncaoAtiva As String
End Class
