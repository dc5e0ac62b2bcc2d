''' <summary>
''' Holds one função-like position row for the Cargos grid, filled by CargoBusiness; Image starts as
''' the warning icon.
''' </summary>
Public Class Cargo
    Public Property Image As Image = My.Resources.warning
    Public Property Municipio As String
    Public Property NomeEntidade As String
    Public Property CodigoCargo As String
    Public Property CodigoTCE As String
    Public Property NomeCargo As String
    Public Property Status As Integer
    Public Property StatusDescricao As String
End Class
