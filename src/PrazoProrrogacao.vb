''' <summary>
''' Declares the class PrazoProrrogacao; this declaration adds no members.
''' </summary>
Public Class PrazoProrrogacao
End Class
