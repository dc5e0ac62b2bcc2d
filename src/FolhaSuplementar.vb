''' <summary>
''' Holds one record as settable properties and has no behaviour of its own. Nearly every value,
''' including amounts, dates and bank details, is stored as text, so any parsing or checking is left
''' to the code that fills or reads it.
''' </summary>
Public Class FolhaSuplementar
    ''' <summary>
    ''' This initializer runs for each new instance, so every record starts with the warning
    ''' resource as its image until a caller replaces it.
    ''' </summary>
    Public Property Image As Image = My.Resources.warning

    Public Property Codigo As String
    Public Property CodFirma As String
    Public Property CPF As String
    Public Property Nome As String
    Public Property Cargo As String
    Public Property TipoCadastroFuncao As String
    Public Property TipoOutraOcupacao As String
    Public Property CodigoMunicipioFuncao As String
    Public Property CodigoEntidadeFuncao As String
    Public Property CargoPolitico As String
    Public Property FuncaoGoverno As String
    Public Property Estagiario As String
    Public Property OutraOcupacao As String
    Public Property Funcao As String
    Public Property Situacao As String
    Public Property RegimeJuridico As String
    Public Property AcimaTeto As String
    Public Property ProcessoJudicial As String
    Public Property TipoPagto As String
    Public Property Banco As String
    Public Property Agencia As String
    Public Property ContaCorrente As String
    Public Property Vencimento As String
    Public Property Desconto As String
    Public Property Liquido As String
    Public Property ValorPagto As String
    Public Property ValorPagtoOutra As String
    Public Property Valor As String
    Public Property Especificar As String
    Public Property Descricao As String
    Public Property TipoVerba As String
    Public Property DataNascimento As String
    ''' <summary>
    ''' If never set, the Integer properties read as 0, while the String properties read as Nothing.
    ''' </summary>
    Public Property Qualificacao As Integer
    Public Property PensaoJudicial As String
    Public Property Tipo As String
    Public Property Pensionista As String
    Public Property Status As Integer
    Public Property StatusDescricao As String
    Public Property Outra As String
    Public Property Apo As String
    Public Property CodigoTCE As String
    ''' <summary>
    ''' Both lists start as Nothing rather than empty, so a list must be assigned before items are
    ''' added or the list is iterated.
    ''' </summary>
    Public Property VerbaList As List(Of VerbasFolha)
    Public Property VerbaPensionistaList As List(Of VerbaPensionista)
End Class
