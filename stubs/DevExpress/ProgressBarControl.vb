' Stand-in for the DevExpress ProgressBarControl and MarqueeProgressBarControl
' (DevExpress.XtraEditors) and their Properties (RepositoryItemProgressBar,
' RepositoryItemMarqueeProgressBar): Windows Forms bars painted from EditValue and
' Properties.Maximum, and a marquee block that runs while the bar is visible.
Imports System.ComponentModel
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>
    ''' Base das Properties dos editores: o designer as inicia com BeginInit/EndInit.
    ''' </summary>
    Public Class RepositoryItem
        Implements ISupportInitialize

        Friend Dono As Control

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If Dono IsNot Nothing Then Dono.Invalidate()
        End Sub
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem

        Private _maximum As Integer = 100

        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        ''' <summary>
        ''' Step is only stored: nothing here reads it, whereas in DevExpress PerformStep advances
        ''' the bar's position by Step.
        ''' </summary>
        Public Property [Step] As Integer = 10

        Public Property Maximum As Integer
            Get
                Return _maximum
            End Get
            Set(value As Integer)
                _maximum = value
                If Dono IsNot Nothing Then Dono.Invalidate()
            End Set
        End Property
    End Class

    Public Class RepositoryItemMarqueeProgressBar
        Inherits RepositoryItem

        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        Public Property MarqueeAnimationSpeed As Integer = 100
        Public Property MarqueeWidth As Integer = 50
    End Class

End Namespace

Namespace DevExpress.XtraEditors

    Public Class ProgressBarControl
        Inherits Control

        Private _editValue As Object = 0

        Public ReadOnly Property Properties As New RepositoryItemProgressBar

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.Selectable, False)
            Properties.Dono = Me
        End Sub

        ''' <summary>
        ''' A posição da barra. É Object como no DevExpress, por isso o código pode fazer
        ''' EditValue += 1 e CInt(EditValue).
        ''' </summary>
        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                _editValue = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim posicao As Double = 0
            If _editValue IsNot Nothing AndAlso IsNumeric(_editValue) Then posicao = CDbl(_editValue)
            Dim fracao = If(Properties.Maximum > 0, Math.Max(0, Math.Min(1, posicao / Properties.Maximum)), 0)

            e.Graphics.Clear(SystemColors.Window)
            Dim cheio = CInt((Width - 2) * fracao)
            If cheio > 0 Then
                ' Both bars fill with this fixed colour and never read Properties.LookAndFeel,
                ' whereas DevExpress paints them from the skin that LookAndFeel selects.
                Using pincel As New SolidBrush(Color.FromArgb(49, 68, 126))
                    e.Graphics.FillRectangle(pincel, 1, 1, cheio, Height - 2)
                End Using
            End If
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
        End Sub
    End Class

    Public Class MarqueeProgressBarControl
        Inherits Control

        Private WithEvents Relogio As New Timer
        Private _posicao As Integer

        Public ReadOnly Property Properties As New RepositoryItemMarqueeProgressBar
        Public Property EditValue As Object

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.Selectable, False)
            Properties.Dono = Me
        End Sub

        ''' <summary>
        ''' O bloco só anda enquanto a barra está visível.
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            Relogio.Interval = Math.Max(1, Properties.MarqueeAnimationSpeed)
            Relogio.Enabled = Visible AndAlso IsHandleCreated
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Relogio.Interval = Math.Max(1, Properties.MarqueeAnimationSpeed)
            Relogio.Enabled = Visible
        End Sub

        Private Sub Relogio_Tick(sender As Object, e As EventArgs) Handles Relogio.Tick
            _posicao += 8
            If _posicao > Width Then _posicao = -Properties.MarqueeWidth
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(SystemColors.Window)
            Using pincel As New SolidBrush(Color.FromArgb(49, 68, 126))
                e.Graphics.FillRectangle(pincel, _posicao, 1, Properties.MarqueeWidth, Height - 2)
            End Using
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Relogio.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
