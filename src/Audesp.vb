''' <summary>
''' Carries the AUDESP parameters AudespForm loads and saves; TipoEntidade is the combo index plus
''' one.
''' </summary>
Public Class Audesp
    Public Property Codigo As String
    Public Property NomeEntidade As String
    Public Property TipoEntidade As Integer
    Public Property CadastroEntidade As String
    Public Property GeraFirma As Integer
    Public Property GeraFirmaVerba As Integer
    Public Property CaminhoXSD As String
End Class
