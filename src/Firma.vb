Public Class Firma
    Public Property NOME As String
    Public Property Endereco As String
    Public Property Bairro As String
    Public Property CIDADE As String
    Public Property Estado As String
    Public Property CEP As String
    Public Property CNPJ As String
    Public Property Telefone As String
    Public Property Ano As Integer
    Public Property Numero As String
    Public Property DDD As String
    Public Property EMail As String
    ''' <summary>
    ''' The coat of arms exactly as the Brazao table returns it.
    ''' </summary>
    Public Property Brazao As Object
End Class
