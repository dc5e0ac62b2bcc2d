''' <summary>
''' Carries one selection-process record with its candidate data as a plain bound object. Image
''' starts as the warning resource, and Status with StatusDescricao hold its numeric state and that
''' state's text, as in Cargo and Funcao. Dates appear two ways: as nullable Date properties, which
''' stay Nothing when no date is given, and as separate year, month and day strings for the initial
''' validity, the planned extension and the extension deadline. The special-vacancy counts are typed
''' Object, so they hold whatever value is assigned. Id, OrdemClassificacao and Status are the only
''' integers; every other code, number and CPF is text.
''' </summary>
Public Class ConcursoPublicoEfetivo
    Public Property Image As Image = My.Resources.warning
    Public Property Id As Integer
    Public Property Municipio As String
    Public Property Entidade As String
    Public Property EntidadeDescricao As String
    Public Property NumeroProcessoSelecao As String
    Public Property AnoProcessoSelecao As String
    ''' <summary>
    ''' The database decimal, which LerBase turns into "0.00" text.
    ''' </summary>
    Public Property VagasEspeciaisAfro As Object
    Public Property VagasEspeciaisDef As Object
    Public Property CodigoFatorArredondamento As String
    Public Property AnoPrazoValidadeInic As String
    Public Property MesPrazoValidadeInic As String
    Public Property DiaPrazoValidadeInic As String
    Public Property AnoPrazoPrevistoPror As String
    Public Property MesPrazoPrevistoPror As String
    Public Property DiaPrazoPrevistoPror As String
    Public Property AnoPrazoValidadeInicdtPrazo As String
    Public Property MesPrazoValidadeInicdtPrazo As String
    Public Property DiaPrazoValidadeInicdtPrazo As String
    Public Property DataPublicacaoEdital As Date?
    Public Property MeioPublicacaoEdital As String
    Public Property DataAdmissao As String
    Public Property PermiteAtribPontoTitulo As String
    Public Property NumVagasCargoFuncao As String
    Public Property DataPublicacaoListaClassificacao As Date?
    Public Property CodigoEntidadePrevista As String
    Public Property DataAtoHomologacaoConcurso As Date?
    Public Property DataValidadeInicial As Date?
    Public Property DataPublicacaoHomologacao As Date?
    Public Property CodigoCargo As String
    Public Property CpfResponsavelHomologacao As String
    Public Property CodigoCargoResponsavelHomologacao As String
    Public Property CodigoMunicipioEntidadePrevista As String
    Public Property CodigoMunicipio As String
    Public Property NumeroProcesso As String
    Public Property AnoProcesso As String
    Public Property CpfClassificado As String
    Public Property CpfAdmitido As String
    Public Property CpfResponsavelAdmissao As String
    Public Property NomeClassificado As String
    Public Property OrdemClassificacao As Integer
    Public Property CodigoTipoGrupoEspecial As String
    Public Property CodigoEntidade As String
    Public Property AnodtPrazoProrrogValidade As String
    Public Property MesdtPrazoProrrogValidade As String
    Public Property DiadtPrazoProrrogValidade As String
    Public Property DtPublicProrrogConcurso As Date?
    Public Property Status As Integer
    Public Property StatusDescricao As String
End Class
