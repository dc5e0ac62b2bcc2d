''' <summary>
''' Holds one simplified selection process as plain properties with no behaviour of its own: where
''' it is published, its vacancies and its dates, with an image and a status code and its text for
''' showing it as a grid row.
''' </summary>
Public Class ProcessoSeletivoSimplificado
    ''' <summary>
    ''' Every new instance starts with the warning resource as its image.
    ''' </summary>
    Public Property Image As Image = My.Resources.warning
    Public Property Municipio As String
    Public Property Entidade As String
    Public Property EntidadeDescricao As String
    Public Property numVagasCargoFuncao As String
    Public Property meioPublicacaoEdital As String
    Public Property dataPublicacaoEdital As Date?
    Public Property codigoFuncao As String
    Public Property CodigoEntidadePrevista As String
    Public Property CodigoMunicipioEntidadePrevista As String
    Public Property numeroProcessoSelecao As String
    Public Property anoProcessoSelecao As Integer
    ''' <summary>
    ''' The prorrogation and initial validity dates are kept as separate year, month and day
    ''' strings, unlike the nullable Date of dataPublicacaoEdital.
    ''' </summary>
    Public Property anoPrazoPrevistoPror As String
    Public Property mesPrazoPrevistoPror As String
    Public Property diaPrazoPrevistoPror As String
    Public Property anoPrazoValidadeInic As String
    Public Property mesPrazoValidadeInic As String
    Public Property diaPrazoValidadeInic As String
    Public Property Status As Integer
    Public Property StatusDescricao As String
End Class
