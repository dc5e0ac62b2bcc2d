''' <summary>
''' A plain data holder with auto-implemented properties and no behaviour: identifying fields,
''' mostly text-typed attributes, one Decimal amount, whole-number counts, a status code with its
''' description, and two child lists.
''' </summary>
Public Class FolhaOrdinaria
    ''' <summary>
    ''' Every new instance starts with the warning resource image until a caller assigns another.
    ''' </summary>
    Public Property Image As Image = My.Resources.warning

    Public Property Codigo As Int32
    Public Property CodFirma As String
    Public Property CPF As String
    Public Property Nome As String
    Public Property CodigoMunicipioFuncao As String
    Public Property CodigoEntidadeFuncao As String
    Public Property RegimeJuridico As String
    Public Property CargoPolitico As String
    Public Property FuncaoGoverno As String
    Public Property Estagiario As String
    Public Property OutraOcupacao As String
    Public Property Funcao As String
    Public Property Ativid As String
    Public Property Situacao As String
    Public Property AcimaTeto As String
    Public Property ProcessoJudicial As String
    Public Property Vencimento As String
    Public Property Desconto As String
    Public Property Liquido As String
    ''' <summary>
    ''' Valor is Decimal while Vencimento, Desconto and Liquido are strings, so only Valor can be
    ''' summed without parsing.
    ''' </summary>
    Public Property Valor As Decimal
    Public Property Especie As String
    Public Property TipoVerba As String
    Public Property DataNascimento As String
    Public Property Qualificacao As String
    Public Property Outra As String
    Public Property Descricao As String
    Public Property Especificar As String
    Public Property Apo As String
    Public Property PensaoJudicial As String
    Public Property Cargo As String
    Public Property TipoCadastroFuncao As String
    Public Property TipoOutraOcupacao As String
    Public Property Tipo As String
    Public Property Pensionista As String
    ''' <summary>
    ''' Nothing here keeps Status and StatusDescricao in step, so whoever sets one must set the
    ''' other.
    ''' </summary>
    Public Property Status As Integer
    Public Property StatusDescricao As String
    Public Property CodigoTCE As String
    Public Property QuantidadeHorasExtras As Decimal
    Public Property QuantidadeDiasFerias As Integer
    Public Property QuantidadeDiasLicencaPremio As Integer

    ''' <summary>
    ''' Neither list has an initializer, so both are Nothing on a new instance until a caller
    ''' assigns them.
    ''' </summary>
    Public Property VerbaList As List(Of VerbasFolha)
    Public Property VerbaPensionistaList As List(Of VerbaPensionista)

End Class
