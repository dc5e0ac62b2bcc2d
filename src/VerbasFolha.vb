''' <summary>
''' Plain data holder whose eight auto-implemented properties match VerbaPensionista's in name, type
''' and order.
''' </summary>
Public Class VerbasFolha
    Public Property CODTAB As Integer
    Public Property DescricaoCODTAB As String
    Public Property Codigo As Integer
    Public Property TipoVerba As String
    Public Property Descricao As String
    Public Property Valor As Decimal
    Public Property ExisteItem As Boolean
    Public Property Horas As Decimal
End Class
