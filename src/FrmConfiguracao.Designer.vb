<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmConfiguracao
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.txtCaminhoRel = New System.Windows.Forms.TextBox()
        Me.lblCaminhoRel = New System.Windows.Forms.Label()
        Me.txtPorta = New System.Windows.Forms.TextBox()
        Me.lblPorta = New System.Windows.Forms.Label()
        Me.txtUsuario = New System.Windows.Forms.TextBox()
        Me.lblUsuario = New System.Windows.Forms.Label()
        Me.txtSenha = New System.Windows.Forms.TextBox()
        Me.lblSenha = New System.Windows.Forms.Label()
        Me.txtBanco = New System.Windows.Forms.TextBox()
        Me.lblBanco = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.btnSalvar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtCaminhoRel
        '
        Me.txtCaminhoRel.Location = New System.Drawing.Point(12, 249)
        Me.txtCaminhoRel.Name = "txtCaminhoRel"
        Me.txtCaminhoRel.Size = New System.Drawing.Size(270, 20)
        Me.txtCaminhoRel.TabIndex = 47
        '
        'lblCaminhoRel
        '
        Me.lblCaminhoRel.AutoSize = True
        Me.lblCaminhoRel.Location = New System.Drawing.Point(9, 233)
        Me.lblCaminhoRel.Name = "lblCaminhoRel"
        Me.lblCaminhoRel.Size = New System.Drawing.Size(122, 13)
        Me.lblCaminhoRel.TabIndex = 48
        Me.lblCaminhoRel.Text = "CAMINHO RELATÓRIO"
        '
        'txtPorta
        '
        Me.txtPorta.Location = New System.Drawing.Point(12, 200)
        Me.txtPorta.Name = "txtPorta"
        Me.txtPorta.Size = New System.Drawing.Size(270, 20)
        Me.txtPorta.TabIndex = 40
        '
        'lblPorta
        '
        Me.lblPorta.AutoSize = True
        Me.lblPorta.Location = New System.Drawing.Point(9, 184)
        Me.lblPorta.Name = "lblPorta"
        Me.lblPorta.Size = New System.Drawing.Size(44, 13)
        Me.lblPorta.TabIndex = 46
        Me.lblPorta.Text = "PORTA"
        '
        'txtUsuario
        '
        Me.txtUsuario.Location = New System.Drawing.Point(12, 111)
        Me.txtUsuario.Name = "txtUsuario"
        Me.txtUsuario.Size = New System.Drawing.Size(270, 20)
        Me.txtUsuario.TabIndex = 38
        '
        'lblUsuario
        '
        Me.lblUsuario.AutoSize = True
        Me.lblUsuario.Location = New System.Drawing.Point(9, 95)
        Me.lblUsuario.Name = "lblUsuario"
        Me.lblUsuario.Size = New System.Drawing.Size(56, 13)
        Me.lblUsuario.TabIndex = 45
        Me.lblUsuario.Text = "USUARIO"
        '
        'txtSenha
        '
        Me.txtSenha.Location = New System.Drawing.Point(12, 157)
        Me.txtSenha.Name = "txtSenha"
        Me.txtSenha.Size = New System.Drawing.Size(270, 20)
        Me.txtSenha.TabIndex = 39
        '
        'lblSenha
        '
        Me.lblSenha.AutoSize = True
        Me.lblSenha.Location = New System.Drawing.Point(9, 141)
        Me.lblSenha.Name = "lblSenha"
        Me.lblSenha.Size = New System.Drawing.Size(44, 13)
        Me.lblSenha.TabIndex = 44
        Me.lblSenha.Text = "SENHA"
        '
        'txtBanco
        '
        Me.txtBanco.Location = New System.Drawing.Point(12, 67)
        Me.txtBanco.Name = "txtBanco"
        Me.txtBanco.Size = New System.Drawing.Size(270, 20)
        Me.txtBanco.TabIndex = 37
        '
        'lblBanco
        '
        Me.lblBanco.AutoSize = True
        Me.lblBanco.Location = New System.Drawing.Point(9, 51)
        Me.lblBanco.Name = "lblBanco"
        Me.lblBanco.Size = New System.Drawing.Size(44, 13)
        Me.lblBanco.TabIndex = 43
        Me.lblBanco.Text = "BANCO"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(12, 22)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(270, 20)
        Me.txtServer.TabIndex = 36
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(9, 6)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(66, 13)
        Me.lblServer.TabIndex = 42
        Me.lblServer.Text = "SERVER/IP"
        '
        'btnSalvar
        '
        Me.btnSalvar.Location = New System.Drawing.Point(12, 281)
        Me.btnSalvar.Name = "btnSalvar"
        Me.btnSalvar.Size = New System.Drawing.Size(273, 54)
        Me.btnSalvar.TabIndex = 41
        Me.btnSalvar.Text = "Salvar"
        Me.btnSalvar.UseVisualStyleBackColor = True
        '
        'FrmConfiguracao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(296, 346)
        Me.Controls.Add(Me.txtCaminhoRel)
        Me.Controls.Add(Me.lblCaminhoRel)
        Me.Controls.Add(Me.txtPorta)
        Me.Controls.Add(Me.lblPorta)
        Me.Controls.Add(Me.btnSalvar)
        Me.Controls.Add(Me.txtUsuario)
        Me.Controls.Add(Me.lblUsuario)
        Me.Controls.Add(Me.txtSenha)
        Me.Controls.Add(Me.lblSenha)
        Me.Controls.Add(Me.txtBanco)
        Me.Controls.Add(Me.lblBanco)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Me.lblServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FrmConfiguracao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FrmConfiguracao"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtCaminhoRel As TextBox
    Friend WithEvents lblCaminhoRel As Label
    Friend WithEvents txtPorta As TextBox
    Friend WithEvents lblPorta As Label
    Friend WithEvents btnSalvar As Button
    Friend WithEvents txtUsuario As TextBox
    Friend WithEvents lblUsuario As Label
    Friend WithEvents txtSenha As TextBox
    Friend WithEvents lblSenha As Label
    Friend WithEvents txtBanco As TextBox
    Friend WithEvents lblBanco As Label
    Friend WithEvents txtServer As TextBox
    Friend WithEvents lblServer As Label
End Class
