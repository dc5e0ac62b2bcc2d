''' <summary>
''' Declares the class Pensao; this declaration adds no members.
''' </summary>
Public Class Pensao
End Class
