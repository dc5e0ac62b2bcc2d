''' <summary>
''' Holds one hiring record as a plain bound object: the contracted person, legal basis, function
''' and court codes, and dates. Image starts as the warning resource. The four dates are nullable
''' and stay Nothing when unset. The decree number, agreement number and convening party are typed
''' Object and take whatever value is assigned.
''' </summary>
Public Class ContTempSemProcSel
    Public Property Image As Image = My.Resources.warning
    Public Property Municipio As String
    Public Property Entidade As String
    Public Property EntidadeDescricao As String
    Public Property nomeContratado As String
    Public Property cpfContratado As String
    Public Property CpfResponsavelContratacao As String
    Public Property fundamentoLegal As String
    Public Property PIS As String
    Public Property dataInicio As Date?
    Public Property dataTermino As Date?
    Public Property houveEntregaDeclaracaoBens As String
    Public Property dataDecreto As Date?
    Public Property dataConvenio As Date?
    Public Property CodigoFuncao As String
    Public Property CodigoTCE As String
    Public Property prazoMaximoContratacao As String
    Public Property CodigoEntidade As String
    Public Property CodigoMunicipio As String
    Public Property numeroDecreto As Object
    Public Property numeroConvenio As Object
    Public Property nomeConvenente As Object
    Public Property Status As Integer
    Public Property StatusDescricao As String
End Class
