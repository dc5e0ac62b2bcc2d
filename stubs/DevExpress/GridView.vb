' Stand-in for the DevExpress GridView (DevExpress.XtraGrid.Views.Grid) with its options and
' appearances, and for GridColumn and GridColumnCollection (DevExpress.XtraGrid.Columns): the
' view creates a column per property of its GridControl's DataSource (an Image property shows
' the picture), finds columns by field name, and puts each column's Caption, Width and Visible
' on the DataGridView that the GridControl hosts.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Columns

    ''' <summary>
    ''' This stub never reads these options, so they change nothing on screen; in DevExpress they
    ''' control whether the column can be edited, grouped, moved, resized or sorted.
    ''' </summary>
    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowGroup As DefaultBoolean
        Public Property AllowIncrementalSearch As Boolean = True
        Public Property AllowMove As Boolean = True
        Public Property AllowShowHide As Boolean = True
        Public Property AllowSize As Boolean = True
        Public Property AllowSort As DefaultBoolean
        Public Property FixedWidth As Boolean
        Public Property [ReadOnly] As Boolean
    End Class

    ''' <summary>
    ''' These flags are only stored, and the stub has no filtering; DevExpress uses them for the
    ''' column's filter menu and auto-filter row.
    ''' </summary>
    Public Class OptionsColumnFilter
        Public Property AllowAutoFilter As Boolean = True
        Public Property AllowFilter As Boolean = True
    End Class

    ''' <summary>
    ''' Uma coluna da view, ligada a uma propriedade (FieldName) das linhas da fonte.
    ''' </summary>
    Public Class GridColumn
        Friend ReadOnly FieldName As String
        Friend Descritor As PropertyDescriptor
        Friend Coluna As DataGridViewColumn
        Private _caption As String = ""
        Private _width As Integer = 75
        Private _visible As Boolean = True

        ''' <summary>
        ''' In this stub only the view creates columns, from the data source's property names, and
        ''' FieldName cannot change afterwards; DevExpress's GridColumn has a public constructor and
        ''' a settable FieldName.
        ''' </summary>
        Friend Sub New(fieldName As String)
            Me.FieldName = fieldName
        End Sub

        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property OptionsFilter As New OptionsColumnFilter

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                Aplica()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                Aplica()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Aplica()
            End Set
        End Property

        ''' <summary>
        ''' Leva o título, a largura e a visibilidade para a coluna da DataGridView. Sem título a
        ''' coluna mostra o nome do campo.
        ''' </summary>
        Friend Sub Aplica()
            If Coluna Is Nothing Then Exit Sub
            Coluna.HeaderText = If(_caption = "", FieldName, _caption)
            Coluna.Width = Math.Max(Coluna.MinimumWidth, _width)
            Coluna.Visible = _visible
        End Sub
    End Class

    Public Class GridColumnCollection
        Inherits Collection(Of GridColumn)

        Private ReadOnly _view As Views.Grid.GridView

        Friend Sub New(view As Views.Grid.GridView)
            _view = view
        End Sub

        ''' <summary>
        ''' A coluna ligada ao campo com esse nome, ou Nothing quando não há.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                Return Me.FirstOrDefault(Function(c) c.FieldName = fieldName)
            End Get
        End Property

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _view.MontaGrade()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum DrawFocusRectStyle
        None
    End Enum

    Public Class GridViewAppearances
        Public ReadOnly Property EvenRow As New AppearanceObject
        Public ReadOnly Property HeaderPanel As New AppearanceObject
    End Class

    Public Class GridOptionsBehavior
        ''' <summary>
        ''' Editable is never read here, and the hosted DataGridView is always read-only; in
        ''' DevExpress, a view with Editable set to True lets users edit cells.
        ''' </summary>
        Public Property Editable As Boolean = True
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowColumnMoving As Boolean = True
        Public Property AllowColumnResizing As Boolean = True
        Public Property AllowFilter As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowSort As Boolean = True
    End Class

    Public Class ColumnViewOptionsFind
        Public Property FindNullPrompt As String
    End Class

    Public Class GridOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
    End Class

    Public Class GridOptionsView
        Public Property ColumnAutoWidth As Boolean = True
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowIndicator As Boolean = True
    End Class

    Public Class GridView
        Inherits BaseView
        Implements ISupportInitialize

        Public Sub New()
            Columns = New GridColumnCollection(Me)
        End Sub

        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property Appearance As New GridViewAppearances
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsFind As New ColumnViewOptionsFind
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection
        Public ReadOnly Property OptionsView As New GridOptionsView
        Public Property FocusRectStyle As DrawFocusRectStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            MontaGrade()
        End Sub

        ''' <summary>
        ''' Sem colunas, a view cria uma para cada propriedade das linhas da nova fonte, na ordem
        ''' em que a classe as declara. As colunas que já existem ficam e passam a ler os campos
        ''' de mesmo nome da nova fonte.
        ''' </summary>
        Friend Overrides Sub FonteMudou()
            If GridControl Is Nothing Then Exit Sub
            Dim campos = GridControl.Campos()
            If Columns.Count = 0 Then
                For Each campo As PropertyDescriptor In campos
                    Columns.Add(New GridColumn(campo.Name))
                Next
            End If
            For Each coluna In Columns
                coluna.Descritor = campos.Find(coluna.FieldName, False)
            Next
            MontaGrade()
        End Sub

        ''' <summary>
        ''' Refaz as colunas da DataGridView a partir de Columns e aplica as opções da view.
        ''' </summary>
        Friend Overrides Sub MontaGrade()
            If GridControl Is Nothing Then Exit Sub
            Dim grade = GridControl.Grade

            grade.Rows.Clear()
            grade.Columns.Clear()
            For Each coluna In Columns
                Dim tipo = If(coluna.Descritor Is Nothing, GetType(String), coluna.Descritor.PropertyType)
                tipo = If(Nullable.GetUnderlyingType(tipo), tipo)
                Dim nova As DataGridViewColumn
                If GetType(Image).IsAssignableFrom(tipo) Then
                    nova = New DataGridViewImageColumn With {.ImageLayout = DataGridViewImageCellLayout.Normal}
                    nova.DefaultCellStyle.NullValue = Nothing
                ElseIf tipo Is GetType(Boolean) Then
                    nova = New DataGridViewCheckBoxColumn
                Else
                    nova = New DataGridViewTextBoxColumn
                    If tipo Is GetType(Date) Then nova.DefaultCellStyle.Format = "d"
                End If
                nova.Name = coluna.FieldName
                ' Sorting is always off here, whatever AllowSort says; DevExpress sorts a column
                ' when its header is clicked unless sorting is disabled.
                nova.SortMode = DataGridViewColumnSortMode.NotSortable
                nova.Tag = coluna
                grade.Columns.Add(nova)
                coluna.Coluna = nova
                coluna.Aplica()
            Next

            grade.RowHeadersVisible = OptionsView.ShowIndicator
            grade.ColumnHeadersVisible = OptionsView.ShowColumnHeaders
            grade.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            grade.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving
            grade.AllowUserToResizeColumns = OptionsCustomization.AllowColumnResizing
            If OptionsView.EnableAppearanceEvenRow AndAlso Not Appearance.EvenRow.BackColor.IsEmpty Then
                grade.AlternatingRowsDefaultCellStyle.BackColor = Appearance.EvenRow.BackColor
            End If
            If Appearance.HeaderPanel.Options.UseTextOptions AndAlso Appearance.HeaderPanel.TextOptions.WordWrap = WordWrap.Wrap Then
                grade.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
            End If

            GridControl.RecarregaLinhas()
        End Sub
    End Class

End Namespace
