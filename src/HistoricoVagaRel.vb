''' <summary>
''' Declares no members; MdiPrincipal keeps a list of it in historicoVagaRelList.
''' </summary>
Public Class HistoricoVagaRel
End Class
