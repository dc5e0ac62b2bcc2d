''' <summary>
''' Holds one payment row as a plain data object, with settable person, job, bank and amount
''' properties and no logic except the starting image.
''' </summary>
Public Class PagamentoFolhaOrdinaria

    Public Sub New()
        ' Every new instance starts with the warning resource as its image, and nothing else in
        ' the class changes it.
        Image = My.Resources.warning
    End Sub

    Public Property Image As Image
    Public Property CodigoEntidadeFuncao As String
    Public Property CodigoMunicipioFuncao As String
    Public Property CodFirma As String
    Public Property CODIGO As String
    Public Property CPF As String
    Public Property Nome As String
    Public Property Apo As String
    Public Property CargoPolitico As String
    Public Property Funcao As String
    Public Property CodigoTCE As String
    Public Property TipoPagto As Integer
    Public Property Cargo As String
    Public Property Vencimento As Decimal
    Public Property Desconto As Decimal
    ''' <summary>
    ''' Liquido is stored on its own; nothing here derives it from Vencimento and Desconto or checks
    ''' that they agree.
    ''' </summary>
    Public Property Liquido As Decimal
    Public Property ValorPagto As String
    Public Property ValorPagtoOutra As String
    Public Property Tipo As String
    Public Property Banco As String
    Public Property Agencia As String
    Public Property CC As String
    Public Property Pensionista As Boolean
    ''' <summary>
    ''' Status and StatusDescricao are set separately, with no link kept between them.
    ''' </summary>
    Public Property Status As Integer
    Public Property StatusDescricao As String

End Class
