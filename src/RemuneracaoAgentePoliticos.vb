' Holds one political agent's pay record for a month, keeping gross pay and deductions as Decimal
' while net pay and months stay as text.
Imports Dapper

Public Class RemuneracaoAgentePoliticos

    Public Sub New()
        Image = My.Resources.warning
        ' Every new record starts pending: Status gets the enum's Integer value and
        ' StatusDescricao its member name, so both agree until either is reassigned.
        Status = EnumHelper.Status.Pendente
        StatusDescricao = EnumHelper.Status.Pendente.ToString
    End Sub

    Public Property Image As Image
    Public Property CPF As String
    Public Property Cargo As String
    Public Property VencimentoZerado As String
    Public Property RemuneracaoBruta As Decimal
    Public Property DeducoesFaltas As Decimal
    Public Property OutrasDeducoes As Decimal
    Public Property RemuneracaoLiquida As String
    Public Property MesRemuneracao As String
    Public Property Motivo As String
    Public Property Mes As String
    Public Property Status As Integer
    Public Property StatusDescricao As String

End Class
