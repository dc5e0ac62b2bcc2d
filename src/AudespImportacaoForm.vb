''' <summary>
''' Declares a public class and adds no members, fields or behavior here.
''' </summary>
Public Class AudespImportacaoForm

End Class
