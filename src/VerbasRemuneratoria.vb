Imports System.Drawing

Public Class VerbasRemuneratoria

    ''' <summary>
    ''' Each new instance starts with the warning resource as its image until a caller assigns a
    ''' different one.
    ''' </summary>
    Public Property Image As Image = My.Resources.warning
    Public Property Empresa As Integer
    Public Property Firma As String
    Public Property NomeFirma As String
    Public Property Item As Integer
    Public Property Descricao As String
    Public Property TetoConstitucional As String
    ''' <summary>
    ''' Status and StatusDescricao are set independently, and nothing in this class keeps them
    ''' consistent.
    ''' </summary>
    Public Property Status As Integer
    Public Property StatusDescricao As String

End Class
