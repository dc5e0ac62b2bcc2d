' Stand-in for the DevExpress GridControl (DevExpress.XtraGrid) and the BaseView it shows
' (DevExpress.XtraGrid.Views.Base): a Windows Forms control that hosts a DataGridView and lists
' the rows of its DataSource (a List of objects or a DataTable) in the columns of its MainView.
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Views.Base

    Public Class BaseView
        Inherits Component

        Private _gridControl As GridControl

        Public Property Name As String

        Public Property GridControl As GridControl
            Get
                Return _gridControl
            End Get
            Set(value As GridControl)
                _gridControl = value
                MontaGrade()
            End Set
        End Property

        ''' <summary>
        ''' Relê as linhas da fonte de dados e redesenha a grade.
        ''' </summary>
        Public Sub RefreshData()
            If GridControl IsNot Nothing Then GridControl.RecarregaLinhas()
        End Sub

        ''' <summary>
        ''' Chamado pelo GridControl quando o DataSource muda.
        ''' </summary>
        Friend Overridable Sub FonteMudou()
        End Sub

        ''' <summary>
        ''' Monta as colunas da DataGridView do GridControl a partir da view.
        ''' </summary>
        Friend Overridable Sub MontaGrade()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid

    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly Grade As New DataGridView
        Private _dataSource As Object
        Private _mainView As BaseView

        Public ReadOnly Property ViewCollection As New List(Of BaseView)

        Public Sub New()
            Grade.Dock = DockStyle.Fill
            Grade.VirtualMode = True
            Grade.ReadOnly = True
            Grade.AllowUserToAddRows = False
            Grade.AllowUserToDeleteRows = False
            Grade.AllowUserToResizeRows = False
            Grade.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            Grade.BackgroundColor = Color.White
            Grade.BorderStyle = BorderStyle.FixedSingle
            Grade.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            AddHandler Grade.CellValueNeeded, AddressOf Grade_CellValueNeeded
            Controls.Add(Grade)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                _mainView = value
                If value IsNot Nothing AndAlso value.GridControl IsNot Me Then value.GridControl = Me
            End Set
        End Property

        ''' <summary>
        ''' A lista ou DataTable mostrada. A view cria as colunas a partir das propriedades dos
        ''' objetos (ou das colunas da tabela) quando ainda não tem nenhuma.
        ''' </summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                If MainView IsNot Nothing Then
                    MainView.FonteMudou()
                Else
                    RecarregaLinhas()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Relê a fonte de dados (quantas linhas ela tem agora) e redesenha a grade.
        ''' </summary>
        Public Sub RefreshDataSource()
            RecarregaLinhas()
        End Sub

        ''' <summary>
        ''' As linhas da fonte: a própria lista, ou a DataView de uma DataTable.
        ''' </summary>
        Friend ReadOnly Property Lista As IList
            Get
                If _dataSource Is Nothing Then Return Nothing
                Return TryCast(ListBindingHelper.GetList(_dataSource), IList)
            End Get
        End Property

        ''' <summary>
        ''' As propriedades de cada linha da fonte (o nome de cada uma é o FieldName da coluna).
        ''' </summary>
        Friend Function Campos() As PropertyDescriptorCollection
            If _dataSource Is Nothing Then Return PropertyDescriptorCollection.Empty
            Return ListBindingHelper.GetListItemProperties(_dataSource)
        End Function

        Friend Sub RecarregaLinhas()
            Dim linhas = If(Lista Is Nothing OrElse Grade.ColumnCount = 0, 0, Lista.Count)
            ' Limpar de uma vez é bem mais rápido que tirar linha a linha ao diminuir RowCount.
            If linhas < Grade.RowCount Then Grade.Rows.Clear()
            Grade.RowCount = linhas
            Grade.Invalidate()
        End Sub

        Private Sub Grade_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs)
            Dim coluna = TryCast(Grade.Columns(e.ColumnIndex).Tag, GridColumn)
            Dim linhas = Lista
            If coluna Is Nothing OrElse coluna.Descritor Is Nothing OrElse linhas Is Nothing OrElse e.RowIndex >= linhas.Count Then Exit Sub
            e.Value = coluna.Descritor.GetValue(linhas(e.RowIndex))
        End Sub
    End Class

End Namespace
