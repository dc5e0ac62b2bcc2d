''' <summary>
''' Holds one payroll summary per movement and calculation type: FGTS plus political and
''' non-political totals kept as text, a numeric status with description, and a warning image set on
''' construction.
''' </summary>
Public Class ResumoFolhaOrdinaria

    Public Sub New()
        Image = My.Resources.warning
    End Sub

    Public Property Image As Image
    Public Property ValorFGTS As String
    Public Property ValorGeralPolitico As String
    Public Property ValorProprioPolitico As String
    Public Property ValorGeralNaoPolitico As String
    Public Property ValorProprioNaoPolitico As String
    Public Property Movto As Integer
    Public Property TipoCalculo As Integer
    Public Property Descricao As String
    Public Property Status As Integer
    Public Property StatusDescricao As String

End Class
