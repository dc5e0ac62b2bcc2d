''' <summary>
''' Holds one employee record as plain properties with no logic: identification, pensão and movement
''' flags, cargo and função data, entity and municipality, TCE codes, political-office fields and
''' two pairs of bank account fields. Dapper fills it by matching column names to property names, so
''' renaming a property leaves that column's value unset.
''' </summary>
Public Class Funcionario
    Public Property CodFirma As String
    Public Property CODIGO As String
    Public Property CPF As String
    Public Property Nome As String
    ''' <summary>
    ''' The database datetime as Dapper reads it, so IsDate and the later conversions to text use
    ''' the current culture.
    ''' </summary>
    Public Property DtNasc As Object
    Public Property PensaoJudicial As String
    Public Property TIPMOVTO As Integer
    Public Property NaoGeraAposentado As Integer
    Public Property Ativid As String
    Public Property CGFuncao As String
    ''' <summary>
    ''' Nullable, so a missing value stays Nothing instead of becoming False as the three calculo
    ''' flags below would.
    ''' </summary>
    Public Property fxsal_fc_calc As Boolean?
    Public Property Entidade As String
    Public Property Municipio As String
    Public Property TetoConstitucional As Integer
    Public Property Processo As String
    Public Property RegimeJuridico As String
    Public Property FuncaoComissao As String
    Public Property Descricao As String
    Public Property GERAAUDESP As String
    Public Property PROVIMENTO As Integer
    Public Property CodigoTCE As String
    Public Property TIPOCADASTRO As Integer
    Public Property CargoPolitico As String
    Public Property MotivoRenuncia As String
    Public Property Qualificacao As String
    Public Property Especificar As String
    Public Property NumeroConta As String
    Public Property NroConta As String
    Public Property Agencia As String
    Public Property Banco As String
    Public Property BcoPagto As String
    Public Property calculoMensal As Boolean
    Public Property calculo13 As Boolean
    Public Property calculoRescisorio As Boolean
End Class
