''' <summary>
''' Declares no members; MdiPrincipal keeps a list of it in funcaoRelList.
''' </summary>
Public Class FuncaoRel
End Class
