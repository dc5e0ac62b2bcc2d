' Stand-in for the DevExpress SimpleButton (DevExpress.XtraEditors): a Windows Forms button that
' paints its text and image with the colours of its Appearance, AppearanceHovered,
' AppearancePressed and AppearanceDisabled, shows its ToolTip and raises Click.
Imports System.Drawing.Drawing2D
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors.Controls

    Public Enum BorderStyles
        HotFlat
        NoBorder
    End Enum

End Namespace

Namespace DevExpress.XtraEditors

    Public Enum ImageLocation
        MiddleLeft
    End Enum

    Public Class SimpleButtonImageOptions
        Public Property Location As ImageLocation
    End Class

    Public Class SimpleButton
        Inherits Control

        Friend Shared ReadOnly Dicas As New System.Windows.Forms.ToolTip()

        Private _toolTip As String = ""
        Private _sobre As Boolean
        Private _pressionado As Boolean

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceHovered As New AppearanceObject
        Public ReadOnly Property AppearancePressed As New AppearanceObject
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject
        Public ReadOnly Property ImageOptions As New SimpleButtonImageOptions
        Public Property ButtonStyle As BorderStyles

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            AddHandler Appearance.Changed, AddressOf AparenciaMudou
            AddHandler AppearanceHovered.Changed, AddressOf AparenciaMudou
            AddHandler AppearancePressed.Changed, AddressOf AparenciaMudou
            AddHandler AppearanceDisabled.Changed, AddressOf AparenciaMudou
        End Sub

        Public Property AllowFocus As Boolean
            Get
                Return GetStyle(ControlStyles.Selectable)
            End Get
            Set(value As Boolean)
                SetStyle(ControlStyles.Selectable, value)
                TabStop = value
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = value
                Dicas.SetToolTip(Me, value)
            End Set
        End Property

        Private Sub AparenciaMudou(sender As Object, e As EventArgs)
            Invalidate()
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            MyBase.OnMouseEnter(e)
            _sobre = True
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _sobre = False
            _pressionado = False
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left Then
                _pressionado = True
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _pressionado = False
            Invalidate()
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Space Then
                OnClick(EventArgs.Empty)
            End If
        End Sub

        ''' <summary>
        ''' A cor do estado atual (desabilitado, pressionado ou com o mouse em cima) quando foi dada,
        ''' senão a da Appearance, senão a padrão.
        ''' </summary>
        Private Function Cor(estado As AppearanceObject, ler As Func(Of AppearanceObject, Color), padrao As Color) As Color
            If estado IsNot Nothing AndAlso Not ler(estado).IsEmpty Then Return ler(estado)
            If Not ler(Appearance).IsEmpty Then Return ler(Appearance)
            Return padrao
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim estado As AppearanceObject = Nothing
            If Not Enabled Then
                estado = AppearanceDisabled
            ElseIf _pressionado Then
                estado = AppearancePressed
            ElseIf _sobre Then
                estado = AppearanceHovered
            End If

            Dim area = ClientRectangle
            Dim fundo = Cor(estado, Function(a) a.BackColor, BackColor)
            Dim fundo2 = Cor(estado, Function(a) a.BackColor2, fundo)
            If area.Width > 0 AndAlso area.Height > 0 Then
                If fundo2 <> fundo Then
                    Using pincel As New LinearGradientBrush(area, fundo, fundo2, Appearance.GradientMode)
                        e.Graphics.FillRectangle(pincel, area)
                    End Using
                Else
                    Using pincel As New SolidBrush(fundo)
                        e.Graphics.FillRectangle(pincel, area)
                    End Using
                End If
            End If

            If ButtonStyle <> BorderStyles.NoBorder Then
                Using caneta As New Pen(Cor(estado, Function(a) a.BorderColor, SystemColors.ControlDark))
                    e.Graphics.DrawRectangle(caneta, 0, 0, Width - 1, Height - 1)
                End Using
            End If

            ' ImageOptions.Location is never read here, whereas DevExpress places the image by it.
            ' With text, the image always sits 4 pixels from the left edge and the text is centred
            ' over the whole button area.
            Dim imagem = If(If(estado IsNot Nothing, estado.Image, Nothing), Appearance.Image)
            If imagem IsNot Nothing Then
                If Text = "" Then
                    e.Graphics.DrawImage(imagem, (Width - imagem.Width) \ 2, (Height - imagem.Height) \ 2, imagem.Width, imagem.Height)
                Else
                    e.Graphics.DrawImage(imagem, 4, (Height - imagem.Height) \ 2, imagem.Width, imagem.Height)
                End If
            End If

            If Text <> "" Then
                Dim texto = Cor(estado, Function(a) a.ForeColor, ForeColor)
                If Not Enabled AndAlso AppearanceDisabled.ForeColor.IsEmpty Then texto = SystemColors.GrayText
                TextRenderer.DrawText(e.Graphics, Text, If(Appearance.Font, Font), area, texto,
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
            End If
        End Sub
    End Class

End Namespace
