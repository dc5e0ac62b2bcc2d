''' <summary>
''' Holds one record's values as plain auto-properties, where Image starts as the warning resource
''' and Status starts as the text "2", converted from an integer.
''' </summary>
Public Class Concessao
    Public Property Image As Image = My.Resources.warning
    Public Property Cargo As Integer
    Public Property Indice As String
    Public Property MesAtual As Integer
    Public Property ValorAnterior As String
    Public Property ValorAtual As String
    Public Property Legislacao As String
    Public Property Reajuste As Boolean

    Public Property Status As String = 2
End Class
