' Stand-in for the DevExpress LabelControl (DevExpress.XtraEditors): a Windows Forms label that
' paints its image and text with the colours and font of its Appearance (AppearanceHovered while
' the mouse is over it), widens to fit its text and shows its ToolTip.
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors

    Public Enum LabelAutoSizeMode
        Horizontal
    End Enum

    Public Enum ImageAlignToText
        LeftCenter
    End Enum

    Public Class LabelControl
        Inherits Control

        Private Const EspacoImagem As Integer = 4
        Private _toolTip As String = ""
        Private _sobre As Boolean
        Private _temTexto As Boolean

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceHovered As New AppearanceObject
        Public Property AutoSizeMode As LabelAutoSizeMode
        Public Property ImageAlignToText As ImageAlignToText

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.Selectable, False)
            AddHandler Appearance.Changed, AddressOf AparenciaMudou
            AddHandler AppearanceHovered.Changed, AddressOf AparenciaMudou
        End Sub

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = value
                SimpleButton.Dicas.SetToolTip(Me, value)
            End Set
        End Property

        Private Sub AparenciaMudou(sender As Object, e As EventArgs)
            If _temTexto Then AjustaLargura()
            Invalidate()
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If _temTexto Then AjustaLargura()
            _temTexto = True
            Invalidate()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            If _temTexto Then AjustaLargura()
        End Sub

        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            MyBase.OnMouseEnter(e)
            _sobre = True
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _sobre = False
            Invalidate()
        End Sub

        ''' <summary>
        ''' Com AutoSizeMode Horizontal a largura acompanha a imagem e o texto; a altura fica a do
        ''' designer. Para o primeiro texto vale a largura que o designer deu (já medida para ele);
        ''' as trocas de texto, fonte ou imagem depois disso mudam a largura.
        ''' </summary>
        Private Sub AjustaLargura()
            Dim largura = TextRenderer.MeasureText(Text, If(Appearance.Font, Font), Size.Empty, TextFormatFlags.NoPadding).Width
            If Appearance.Image IsNot Nothing Then largura += Appearance.Image.Width + EspacoImagem
            Width = largura
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim x = 0
            Dim imagem = Appearance.Image
            If imagem IsNot Nothing Then
                e.Graphics.DrawImage(imagem, 0, (Height - imagem.Height) \ 2, imagem.Width, imagem.Height)
                x = imagem.Width + EspacoImagem
            End If

            Dim cor = Appearance.ForeColor
            If _sobre AndAlso Not AppearanceHovered.ForeColor.IsEmpty Then cor = AppearanceHovered.ForeColor
            If cor.IsEmpty Then cor = ForeColor
            TextRenderer.DrawText(e.Graphics, Text, If(Appearance.Font, Font),
                                  New Rectangle(x, 0, Math.Max(0, Width - x), Height), cor,
                                  TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPadding)
        End Sub
    End Class

End Namespace
