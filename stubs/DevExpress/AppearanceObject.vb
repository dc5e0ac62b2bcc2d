' Stand-in for the DevExpress appearance objects (DevExpress.Utils: AppearanceObject with its
' Options and TextOptions, StateAppearances, ImageOptions and the enums the designers set).
' The controls of this stand-in paint themselves with the colours, font and image kept here.
Imports System.Drawing.Drawing2D

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True]
        [False]
    End Enum

    Public Enum HorzAlignment
        Center
    End Enum

    Public Enum VertAlignment
        Center
    End Enum

    Public Enum WordWrap
        Wrap
    End Enum

    ''' <summary>
    ''' Os UseXxx só guardam o que o designer marcou: o stand-in usa cada valor que foi dado.
    ''' </summary>
    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseBorderColor As Boolean
        Public Property UseFont As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseImage As Boolean
        Public Property UseTextOptions As Boolean
    End Class

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment
        Public Property VAlignment As VertAlignment
        Public Property WordWrap As WordWrap
    End Class

    ''' <summary>
    ''' Cores, fonte e imagem de um estado de um controle. Changed avisa o controle dono para que
    ''' ele se redesenhe quando o código troca um valor com a tela aberta.
    ''' </summary>
    Public Class AppearanceObject
        Private _backColor As Color = Color.Empty
        Private _backColor2 As Color = Color.Empty
        Private _borderColor As Color = Color.Empty
        Private _foreColor As Color = Color.Empty
        Private _font As Font
        Private _image As Image
        Private _gradientMode As LinearGradientMode = LinearGradientMode.Vertical

        Friend Event Changed As EventHandler

        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions

        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property BackColor2 As Color
            Get
                Return _backColor2
            End Get
            Set(value As Color)
                _backColor2 = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(value As Color)
                _borderColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property GradientMode As LinearGradientMode
            Get
                Return _gradientMode
            End Get
            Set(value As LinearGradientMode)
                _gradientMode = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Aparências de um elemento por estado: normal, com o mouse em cima e pressionado.
    ''' </summary>
    Public Class StateAppearances
        Public ReadOnly Property Normal As New AppearanceObject
        Public ReadOnly Property Hovered As New AppearanceObject
        Public ReadOnly Property Pressed As New AppearanceObject
    End Class

    Public Class ImageOptions
        Public Property Image As Image
    End Class

End Namespace
