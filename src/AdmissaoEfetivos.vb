''' <summary>
''' Holds one admission record as settable properties, with no logic of its own: identity, entity
''' and municipality codes, post, selection process, and a status number with its text and icon.
''' </summary>
Public Class AdmissaoEfetivos
    ''' <summary>
    ''' Each new instance starts with the warning icon until code assigns another.
    ''' </summary>
    Public Property Image As Image = My.Resources.warning
    Public Property Municipio As String
    Public Property Entidade As String
    Public Property EntidadeDescricao As String
    Public Property CpfAdmitido As String
    Public Property nomeAdmitido As String
    Public Property PIS As String
    ''' <summary>
    ''' Nullable, so an absent admission date stays Nothing rather than Date.MinValue.
    ''' </summary>
    Public Property dataAdmissao As Date?
    Public Property CodigoCargo As String
    Public Property CodigoTCE As String
    Public Property FuncaoComissao As String
    Public Property cpfResponsavelAdmissao As String
    Public Property CodigoEntidadeDetentora As String
    Public Property prazoMaximoContratacao As String
    Public Property CodigoEntidadePrevista As String
    Public Property CodigoMunicipioEntidadeDetentora As String
    Public Property CodigoMunicipioEntidadePrevista As String
    Public Property numeroProcessoSelecao As Integer
    Public Property anoProcessoSelecao As Integer
    Public Property houveEntregaDeclaracaoBens As String
    Public Property Status As Integer
    Public Property StatusDescricao As String
End Class
