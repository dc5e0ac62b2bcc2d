''' <summary>
''' Declares no members; MdiPrincipal keeps a list of it in listaClassificacaoList.
''' </summary>
Public Class ListaClassificacao
End Class
