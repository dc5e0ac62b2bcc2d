''' <summary>
''' Declares an empty class with no properties or methods.
''' </summary>
Public Class CargoRel
End Class
