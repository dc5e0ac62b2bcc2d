' Stand-in for the DevExpress FlyoutDialog (DevExpress.XtraBars.Docking2010.Customization) and
' FlyoutAction, FlyoutCommand, FlyoutProperties (DevExpress.XtraBars.Docking2010.Views.WindowsUI):
' a modal Windows Forms dialog across the owner that shows the action's Caption and Description
' with one button per command, and returns the Result of the command chosen.
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI

Namespace DevExpress.XtraBars.Docking2010.Views.WindowsUI

    Public Enum FlyoutStyle
        MessageBox
    End Enum

    Public Class FlyoutCommand
        Public Property Text As String
        Public Property Result As DialogResult
    End Class

    Public Class FlyoutAction
        Public Property Caption As String
        Public Property Description As String
        Public ReadOnly Property Commands As New List(Of FlyoutCommand)
    End Class

    Public Class FlyoutProperties
        Public Property ButtonSize As Size
        ''' <summary>
        ''' Show never reads Style in this stub and draws the same dialog for every value; in
        ''' DevExpress, Style chooses between a popup and a message-box layout.
        ''' </summary>
        Public Property Style As FlyoutStyle
    End Class

End Namespace

Namespace DevExpress.XtraBars.Docking2010.Customization

    Public NotInheritable Class FlyoutDialog

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Mostra a pergunta e espera um comando. O diálogo só fecha quando canCloseFunc aceita o
        ''' resultado escolhido (sem canCloseFunc, fecha com qualquer comando).
        ''' </summary>
        Public Shared Function Show(owner As Control, action As FlyoutAction, properties As FlyoutProperties,
                                    canCloseFunc As Predicate(Of DialogResult)) As DialogResult
            Dim resultado As DialogResult = DialogResult.None
            Dim tamanhoBotao = If(properties Is Nothing OrElse properties.ButtonSize.IsEmpty, New Size(100, 40), properties.ButtonSize)
            Dim largura = If(owner IsNot Nothing, owner.Width, 500)
            Dim altura = 110 + tamanhoBotao.Height + 30

            Using janela As New Form
                janela.FormBorderStyle = FormBorderStyle.None
                janela.ShowInTaskbar = False
                janela.BackColor = Color.White
                janela.Text = action.Caption
                janela.ClientSize = New Size(largura, altura)
                If owner IsNot Nothing Then
                    Dim origem = owner.PointToScreen(Point.Empty)
                    janela.StartPosition = FormStartPosition.Manual
                    janela.Location = New Point(origem.X, origem.Y + (owner.Height - altura) \ 2)
                Else
                    janela.StartPosition = FormStartPosition.CenterScreen
                End If

                janela.Controls.Add(New Label With {
                    .Text = action.Caption, .AutoSize = False, .TextAlign = ContentAlignment.MiddleCenter,
                    .Font = New Font("Tahoma", 16.0!), .ForeColor = Color.FromArgb(58, 58, 58),
                    .Location = New Point(0, 24), .Size = New Size(largura, 36)})
                janela.Controls.Add(New Label With {
                    .Text = action.Description, .AutoSize = False, .TextAlign = ContentAlignment.MiddleCenter,
                    .Font = New Font("Tahoma", 11.0!), .ForeColor = Color.FromArgb(58, 58, 58),
                    .Location = New Point(0, 64), .Size = New Size(largura, 28)})

                Dim total = action.Commands.Count * tamanhoBotao.Width + Math.Max(0, action.Commands.Count - 1) * 10
                Dim x = (largura - total) \ 2
                For Each comando In action.Commands
                    Dim escolhido = comando
                    Dim botao As New Button With {.Text = comando.Text, .Size = tamanhoBotao, .Location = New Point(x, 110)}
                    AddHandler botao.Click, Sub()
                                                resultado = escolhido.Result
                                                janela.Close()
                                            End Sub
                    janela.Controls.Add(botao)
                    x += tamanhoBotao.Width + 10
                Next

                AddHandler janela.FormClosing, Sub(sender, e)
                                                   If e.CloseReason = CloseReason.UserClosing AndAlso canCloseFunc IsNot Nothing AndAlso
                                                      Not canCloseFunc(resultado) Then e.Cancel = True
                                               End Sub

                janela.ShowDialog(owner)
            End Using
            Return resultado
        End Function
    End Class

End Namespace
