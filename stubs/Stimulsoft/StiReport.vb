' Stand-in for the Stimulsoft report engine (Stimulsoft.Report.StiReport). It does not read the
' .mrt layout: Load keeps the layout's path, RegData keeps each named data source, and Show
' opens a window titled with the layout's file name that lists the rows of each source.
Imports System.ComponentModel

Namespace Stimulsoft.Report

    Public Class StiDictionary
        ''' <summary>
        ''' As conexões de banco do layout. Sem layout lido, só há o que o código limpa.
        ''' </summary>
        Public ReadOnly Property Databases As New List(Of Object)
    End Class

    Public Class StiReport

        ''' <summary>
        ''' O caminho do layout passado a Load.
        ''' </summary>
        Private _arquivoLayout As String

        ''' <summary>
        ''' As fontes registradas por RegData, pelo nome, na ordem em que vieram.
        ''' </summary>
        Private ReadOnly _fontes As New System.Collections.Specialized.OrderedDictionary(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly Property Dictionary As New StiDictionary

        Public Sub Load(path As String)
            _arquivoLayout = path
        End Sub

        ''' <summary>
        ''' Registra uma fonte de dados: uma lista de objetos, uma DataTable ou um objeto só.
        ''' </summary>
        Public Sub RegData(name As String, data As Object)
            _fontes(name) = data
        End Sub

        ''' <summary>
        ''' No Stimulsoft compila o script do layout; aqui não há script a compilar.
        ''' </summary>
        Public Sub Compile()
        End Sub

        ''' <summary>
        ''' Abre a janela do relatório: uma aba por fonte registrada, com as suas linhas.
        ''' </summary>
        Public Sub Show()
            Dim janela As New Form With {.Text = NomeDoLayout(), .Size = New Size(900, 550), .StartPosition = FormStartPosition.CenterScreen}
            Dim abas As New TabControl With {.Dock = DockStyle.Fill}
            For Each fonte As DictionaryEntry In _fontes
                Dim aba As New TabPage(CStr(fonte.Key))
                aba.Controls.Add(New DataGridView With {
                    .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells, .DataSource = Tabela(fonte.Value)})
                abas.TabPages.Add(aba)
            Next
            janela.Controls.Add(abas)
            janela.Show()
        End Sub

        ''' <summary>
        ''' O nome do arquivo do layout. O caminho vem com "\" do código, por isso a separação
        ''' aceita "\" e "/".
        ''' </summary>
        Private Function NomeDoLayout() As String
            If _arquivoLayout Is Nothing Then Return ""
            Return _arquivoLayout.Split("\"c, "/"c).Last()
        End Function

        ''' <summary>
        ''' As linhas de uma fonte numa DataTable: a própria DataTable; uma lista, uma linha por
        ''' objeto e uma coluna por propriedade; um objeto só, uma linha.
        ''' </summary>
        Private Shared Function Tabela(dados As Object) As DataTable
            If TypeOf dados Is DataTable Then Return DirectCast(dados, DataTable)

            Dim itens As IEnumerable
            Dim campos As PropertyDescriptorCollection
            If TypeOf dados Is IEnumerable AndAlso Not TypeOf dados Is String Then
                itens = DirectCast(dados, IEnumerable)
                campos = ListBindingHelper.GetListItemProperties(dados)
            Else
                itens = New Object() {dados}
                campos = If(dados Is Nothing, PropertyDescriptorCollection.Empty, TypeDescriptor.GetProperties(dados))
            End If

            Dim linhas As New DataTable
            For Each campo As PropertyDescriptor In campos
                linhas.Columns.Add(campo.Name, If(Nullable.GetUnderlyingType(campo.PropertyType), campo.PropertyType))
            Next
            For Each item In itens
                If item Is Nothing Then Continue For
                Dim linha = linhas.NewRow()
                For Each campo As PropertyDescriptor In campos
                    linha(campo.Name) = If(campo.GetValue(item), DBNull.Value)
                Next
                linhas.Rows.Add(linha)
            Next
            Return linhas
        End Function
    End Class

End Namespace
