''' <summary>
''' Nests the Status enum, whose four members take values 0 to 3 in declared order.
''' </summary>
Public Class EnumHelper

    Public Enum Status
        Invalido
        Inconsistente
        Pendente
        Enviado
    End Enum

End Class
