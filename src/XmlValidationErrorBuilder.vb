''' <summary>
''' Collects XML schema validation errors: ValidationEventHandler is attached as the validation
''' callback and keeps only Error-severity events, and GetErrors later joins their messages into one
''' Portuguese report.
''' </summary>
Public Class XmlValidationErrorBuilder
    Private _errors As List(Of System.Xml.Schema.ValidationEventArgs)

    Public Sub New()
        _errors = New List(Of System.Xml.Schema.ValidationEventArgs)()
    End Sub

    Public Sub ValidationEventHandler(ByVal sender As Object, ByVal args As System.Xml.Schema.ValidationEventArgs)
        If args.Severity = Xml.Schema.XmlSeverityType.Error Then _errors.Add(args)
    End Sub

    Public Function GetErrors() As String
        ' Returns Nothing rather than an empty string when no errors were recorded, so callers can
        ' test the result for success.
        If _errors.Count = 0 Then Return Nothing
        Dim mensagem As New System.Text.StringBuilder()
        mensagem.Append("Os seguintes ")
        mensagem.Append(_errors.Count.ToString())
        mensagem.AppendLine(" erros foram encontrados na validação do arquivo XML com o XSD:")

        For Each item As System.Xml.Schema.ValidationEventArgs In _errors
            mensagem.Append("* ")
            mensagem.AppendLine(item.Message)
        Next
        Return mensagem.ToString()
    End Function
End Class
