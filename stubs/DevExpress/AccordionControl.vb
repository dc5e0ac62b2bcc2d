' Stand-in for the DevExpress AccordionControl and AccordionControlElement
' (DevExpress.XtraBars.Navigation): a side menu painted on a Windows Forms control. Groups show
' their elements while Expanded and open or close on a click (one open group per level with
' ExpandElementMode.Single); clicking an element raises its Click event.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraBars.Navigation

    Public Enum ElementStyle
        ' Group é o estilo padrão: o designer só escreve Style nos itens.
        Group
        Item
    End Enum

    Public Enum ExpandElementMode
        ''' <summary>
        ''' Only Single exists in this stub; DevExpress's ExpandElementMode also has Multiple, which
        ''' lets several groups stay expanded at once.
        ''' </summary>
        [Single]
    End Enum

    Public Enum ScrollBarMode
        ''' <summary>
        ''' Only Hidden exists in this stub, and the control never draws a scroll bar whatever the
        ''' mode; DevExpress also has modes that show one.
        ''' </summary>
        Hidden
    End Enum

    Public Class AccordionControlAppearances
        Public ReadOnly Property AccordionControl As New AppearanceObject
        Public ReadOnly Property Item As New StateAppearances
    End Class

    ''' <summary>
    ''' Elementos de um AccordionControl (nível de cima) ou de um grupo.
    ''' </summary>
    Public Class AccordionControlElementCollection
        Inherits Collection(Of AccordionControlElement)

        Private ReadOnly _controle As AccordionControl
        Private ReadOnly _pai As AccordionControlElement

        Friend Sub New(controle As AccordionControl, pai As AccordionControlElement)
            _controle = controle
            _pai = pai
        End Sub

        Public Sub AddRange(elementos As AccordionControlElement())
            For Each elemento In elementos
                Add(elemento)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As AccordionControlElement)
            item.Raiz = _controle
            item.Pai = _pai
            MyBase.InsertItem(index, item)
            If item.Controle IsNot Nothing Then item.Controle.Invalidate()
        End Sub
    End Class

    Public Class AccordionControlElement
        Inherits Component

        Friend Raiz As AccordionControl
        Friend Pai As AccordionControlElement
        Private _text As String = ""
        Private _expanded As Boolean

        Public Event Click As EventHandler

        Public Sub New()
            Elements = New AccordionControlElementCollection(Nothing, Me)
        End Sub

        Public ReadOnly Property Elements As AccordionControlElementCollection
        Public ReadOnly Property Appearance As New StateAppearances
        Public ReadOnly Property ImageOptions As New ImageOptions
        Public Property Name As String
        Public Property Style As ElementStyle

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If Controle IsNot Nothing Then Controle.Invalidate()
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                _expanded = value
                If Controle IsNot Nothing Then Controle.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' O AccordionControl onde o elemento está, direto ou por meio dos grupos acima dele.
        ''' </summary>
        Friend ReadOnly Property Controle As AccordionControl
            Get
                If Raiz IsNot Nothing Then Return Raiz
                If Pai IsNot Nothing Then Return Pai.Controle
                Return Nothing
            End Get
        End Property

        Friend Sub DisparaClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class AccordionControl
        Inherits Control
        Implements ISupportInitialize

        Private Const AlturaGrupo As Integer = 36
        Private Const AlturaItem As Integer = 30
        Private Const Recuo As Integer = 14

        ''' <summary>
        ''' Uma linha desenhada: o elemento, o nível e o retângulo na tela.
        ''' </summary>
        Private Class Linha
            Public Elemento As AccordionControlElement
            Public Nivel As Integer
            Public Area As Rectangle
        End Class

        Private _sobre As AccordionControlElement
        Private _pressionado As AccordionControlElement
        Private _selecionado As AccordionControlElement
        Private _rolagem As Integer

        Public ReadOnly Property Appearance As New AccordionControlAppearances
        Public ReadOnly Property Elements As AccordionControlElementCollection
        Public Property ExpandElementMode As ExpandElementMode
        Public Property ScrollBarMode As ScrollBarMode

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            Elements = New AccordionControlElementCollection(Me, Nothing)
            AddHandler Appearance.AccordionControl.Changed, Sub() Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        ''' <summary>
        ''' As linhas visíveis: cada elemento e, dentro dos grupos abertos, os seus elementos.
        ''' </summary>
        Private Function Linhas() As List(Of Linha)
            Dim lista As New List(Of Linha)
            Dim y = -_rolagem
            Dim percorre As Action(Of AccordionControlElementCollection, Integer) = Nothing
            percorre = Sub(elementos, nivel)
                           For Each elemento In elementos
                               Dim altura = If(nivel = 0 AndAlso elemento.Style = ElementStyle.Group, AlturaGrupo, AlturaItem)
                               lista.Add(New Linha With {.Elemento = elemento, .Nivel = nivel, .Area = New Rectangle(0, y, Width, altura)})
                               y += altura
                               If elemento.Style = ElementStyle.Group AndAlso elemento.Expanded Then percorre(elemento.Elements, nivel + 1)
                           Next
                       End Sub
            percorre(Elements, 0)
            Return lista
        End Function

        Private Function LinhaEm(ponto As Point) As Linha
            Return Linhas().FirstOrDefault(Function(l) l.Area.Contains(ponto))
        End Function

        Private Function Fundo() As Color
            Return If(Appearance.AccordionControl.BackColor.IsEmpty, BackColor, Appearance.AccordionControl.BackColor)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(Fundo())
            For Each linha In Linhas()
                If linha.Area.Bottom < 0 OrElse linha.Area.Top > Height Then Continue For
                DesenhaLinha(e.Graphics, linha)
            Next
        End Sub

        Private Sub DesenhaLinha(g As Graphics, linha As Linha)
            Dim el = linha.Elemento
            Dim normal = el.Appearance.Normal
            Dim estado As AppearanceObject = Nothing
            If el Is _pressionado OrElse el Is _selecionado Then
                estado = el.Appearance.Pressed
            ElseIf el Is _sobre Then
                estado = el.Appearance.Hovered
            End If

            Dim corFundo = If(normal.BackColor.IsEmpty, Fundo(), normal.BackColor)
            If estado IsNot Nothing AndAlso Not estado.BackColor.IsEmpty Then corFundo = estado.BackColor
            Dim corTexto = If(normal.ForeColor.IsEmpty, ForeColor, normal.ForeColor)
            If estado IsNot Nothing AndAlso Not estado.ForeColor.IsEmpty Then corTexto = estado.ForeColor

            Using pincel As New SolidBrush(corFundo)
                g.FillRectangle(pincel, linha.Area)
            End Using
            Dim borda = Appearance.Item.Normal.BorderColor
            If Not borda.IsEmpty Then
                Using caneta As New Pen(borda)
                    g.DrawLine(caneta, 0, linha.Area.Bottom - 1, Width, linha.Area.Bottom - 1)
                End Using
            End If

            Dim x = 8 + linha.Nivel * Recuo
            Dim imagem = el.ImageOptions.Image
            If imagem IsNot Nothing Then
                g.DrawImage(imagem, x, linha.Area.Top + (linha.Area.Height - 16) \ 2, 16, 16)
                x += 22
            End If

            TextRenderer.DrawText(g, el.Text, If(normal.Font, Font), New Rectangle(x, linha.Area.Top, Math.Max(0, Width - x - 20), linha.Area.Height),
                                  corTexto, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)

            If el.Style = ElementStyle.Group Then
                ' Seta para baixo no grupo fechado, para cima no aberto.
                Dim cx = Width - 14
                Dim cy = linha.Area.Top + linha.Area.Height \ 2
                Dim seta = If(el.Expanded,
                              {New Point(cx - 4, cy + 2), New Point(cx, cy - 2), New Point(cx + 4, cy + 2)},
                              {New Point(cx - 4, cy - 2), New Point(cx, cy + 2), New Point(cx + 4, cy - 2)})
                Using caneta As New Pen(corTexto, 1.5F)
                    g.DrawLines(caneta, seta)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim linha = LinhaEm(e.Location)
            Dim elemento = If(linha Is Nothing, Nothing, linha.Elemento)
            If elemento IsNot _sobre Then
                _sobre = elemento
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _sobre = Nothing
            _pressionado = Nothing
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim linha = LinhaEm(e.Location)
            _pressionado = If(linha Is Nothing, Nothing, linha.Elemento)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim linha = LinhaEm(e.Location)
            Dim elemento = _pressionado
            _pressionado = Nothing
            Invalidate()
            If e.Button <> MouseButtons.Left OrElse linha Is Nothing OrElse linha.Elemento IsNot elemento Then Exit Sub

            If elemento.Style = ElementStyle.Group Then
                Dim abrir = Not elemento.Expanded
                If abrir AndAlso ExpandElementMode = ExpandElementMode.Single Then
                    ' Só um grupo aberto por nível: os irmãos se fecham.
                    Dim irmaos = If(elemento.Pai Is Nothing, Elements, elemento.Pai.Elements)
                    For Each irmao In irmaos
                        If irmao IsNot elemento AndAlso irmao.Style = ElementStyle.Group Then irmao.Expanded = False
                    Next
                End If
                elemento.Expanded = abrir
                AjustaRolagem(0)
            Else
                _selecionado = elemento
            End If
            elemento.DisparaClick()
        End Sub

        ''' <summary>
        ''' Sem barra de rolagem (ScrollBarMode.Hidden): a roda do mouse rola o menu quando ele
        ''' não cabe na altura do controle.
        ''' </summary>
        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            AjustaRolagem(-e.Delta \ 4)
        End Sub

        Private Sub AjustaRolagem(delta As Integer)
            Dim todas = Linhas()
            Dim total = If(todas.Count = 0, 0, todas.Last().Area.Bottom + _rolagem)
            _rolagem = Math.Max(0, Math.Min(_rolagem + delta, total - Height))
            Invalidate()
        End Sub
    End Class

End Namespace
