''' <summary>
''' Declares a class with no properties, fields or methods at all.
''' </summary>
Public Class Aposentadoria
End Class
