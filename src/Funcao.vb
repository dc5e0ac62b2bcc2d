''' <summary>
''' One função row, filled by FuncaoBusiness from the CSV or AFPAI06; Image starts as the warning
''' icon until a status is set.
''' </summary>
Public Class Funcao
    Public Property Image As Image = My.Resources.warning
    Public Property Municipio As String
    Public Property NomeEntidade As String
    Public Property CodigoFuncao As String
    Public Property CodigoTCE As String
    Public Property NomeFuncao As String
    Public Property Status As Integer
    Public Property StatusDescricao As String
End Class
