Public Class AposentadoPensionista
    Public Property Image As Image = My.Resources.warning
    Public Property Nome As String
    Public Property Tipo As String
    Public Property CPF As String
    ''' <summary>
    ''' Both dates arrive as database datetimes and LerBase replaces them with yyyy-MM-dd text.
    ''' </summary>
    Public Property DataNascimento As Object
    Public Property CodigoMunicipioFuncao As String
    Public Property CodigoEntidadeFuncao As String
    Public Property CargoOrigem As String
    Public Property DataAdmissao As Object
    Public Property Status As Integer
    ''' <summary>The firm of the AFPAI07 row; Update stamps the rows of each firm listed.</summary>
    Public Property CodFirma As Integer
End Class
