<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AudespForm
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
        Me.lblCodigo = New System.Windows.Forms.Label()
        Me.txtCodigo = New System.Windows.Forms.TextBox()
        Me.lblCadastroEntidade = New System.Windows.Forms.Label()
        Me.txtCadastroEntidade = New System.Windows.Forms.TextBox()
        Me.lblNomeEntidade = New System.Windows.Forms.Label()
        Me.txtNomeEntidade = New System.Windows.Forms.TextBox()
        Me.lblTipoEntidade = New System.Windows.Forms.Label()
        Me.cboTipoEntidade = New System.Windows.Forms.ComboBox()
        Me.lblGeraFirma = New System.Windows.Forms.Label()
        Me.cboGeraFirma = New System.Windows.Forms.ComboBox()
        Me.lblGeraFirmaVerba = New System.Windows.Forms.Label()
        Me.cboGeraFirmaVerba = New System.Windows.Forms.ComboBox()
        Me.lblCaminhoXSD = New System.Windows.Forms.Label()
        Me.txtCaminhoXSD = New System.Windows.Forms.TextBox()
        Me.btnSalvar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblCodigo
        '
        Me.lblCodigo.AutoSize = True
        Me.lblCodigo.Location = New System.Drawing.Point(9, 6)
        Me.lblCodigo.Name = "lblCodigo"
        Me.lblCodigo.Size = New System.Drawing.Size(133, 13)
        Me.lblCodigo.TabIndex = 20
        Me.lblCodigo.Text = "CÓDIGO DO MUNICÍPIO"
        '
        'txtCodigo
        '
        Me.txtCodigo.Location = New System.Drawing.Point(12, 22)
        Me.txtCodigo.Name = "txtCodigo"
        Me.txtCodigo.Size = New System.Drawing.Size(270, 20)
        Me.txtCodigo.TabIndex = 0
        '
        'lblCadastroEntidade
        '
        Me.lblCadastroEntidade.AutoSize = True
        Me.lblCadastroEntidade.Location = New System.Drawing.Point(9, 51)
        Me.lblCadastroEntidade.Name = "lblCadastroEntidade"
        Me.lblCadastroEntidade.Size = New System.Drawing.Size(126, 13)
        Me.lblCadastroEntidade.TabIndex = 21
        Me.lblCadastroEntidade.Text = "CÓDIGO DA ENTIDADE"
        '
        'txtCadastroEntidade
        '
        Me.txtCadastroEntidade.Location = New System.Drawing.Point(12, 67)
        Me.txtCadastroEntidade.Name = "txtCadastroEntidade"
        Me.txtCadastroEntidade.Size = New System.Drawing.Size(270, 20)
        Me.txtCadastroEntidade.TabIndex = 1
        '
        'lblNomeEntidade
        '
        Me.lblNomeEntidade.AutoSize = True
        Me.lblNomeEntidade.Location = New System.Drawing.Point(9, 96)
        Me.lblNomeEntidade.Name = "lblNomeEntidade"
        Me.lblNomeEntidade.Size = New System.Drawing.Size(112, 13)
        Me.lblNomeEntidade.TabIndex = 22
        Me.lblNomeEntidade.Text = "NOME DA ENTIDADE"
        '
        'txtNomeEntidade
        '
        Me.txtNomeEntidade.Location = New System.Drawing.Point(12, 112)
        Me.txtNomeEntidade.Name = "txtNomeEntidade"
        Me.txtNomeEntidade.Size = New System.Drawing.Size(270, 20)
        Me.txtNomeEntidade.TabIndex = 2
        '
        'lblTipoEntidade
        '
        Me.lblTipoEntidade.AutoSize = True
        Me.lblTipoEntidade.Location = New System.Drawing.Point(9, 141)
        Me.lblTipoEntidade.Name = "lblTipoEntidade"
        Me.lblTipoEntidade.Size = New System.Drawing.Size(112, 13)
        Me.lblTipoEntidade.TabIndex = 23
        Me.lblTipoEntidade.Text = "TIPO DA ENTIDADE"
        '
        'cboTipoEntidade
        '
        Me.cboTipoEntidade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipoEntidade.FormattingEnabled = True
        Me.cboTipoEntidade.Items.AddRange(New Object() {"1 - Prefeitura", "2 - Câmara", "3 - Iprem"})
        Me.cboTipoEntidade.Location = New System.Drawing.Point(12, 157)
        Me.cboTipoEntidade.Name = "cboTipoEntidade"
        Me.cboTipoEntidade.Size = New System.Drawing.Size(270, 21)
        Me.cboTipoEntidade.TabIndex = 3
        '
        'lblGeraFirma
        '
        Me.lblGeraFirma.AutoSize = True
        Me.lblGeraFirma.Location = New System.Drawing.Point(9, 186)
        Me.lblGeraFirma.Name = "lblGeraFirma"
        Me.lblGeraFirma.Size = New System.Drawing.Size(203, 13)
        Me.lblGeraFirma.TabIndex = 24
        Me.lblGeraFirma.Text = "GERA FIRMA NO CÓDIGO DO CARGO"
        '
        'cboGeraFirma
        '
        Me.cboGeraFirma.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGeraFirma.FormattingEnabled = True
        Me.cboGeraFirma.Items.AddRange(New Object() {"0 - Não", "1 - Sim"})
        Me.cboGeraFirma.Location = New System.Drawing.Point(12, 202)
        Me.cboGeraFirma.Name = "cboGeraFirma"
        Me.cboGeraFirma.Size = New System.Drawing.Size(270, 21)
        Me.cboGeraFirma.TabIndex = 4
        '
        'lblGeraFirmaVerba
        '
        Me.lblGeraFirmaVerba.AutoSize = True
        Me.lblGeraFirmaVerba.Location = New System.Drawing.Point(9, 231)
        Me.lblGeraFirmaVerba.Name = "lblGeraFirmaVerba"
        Me.lblGeraFirmaVerba.Size = New System.Drawing.Size(203, 13)
        Me.lblGeraFirmaVerba.TabIndex = 25
        Me.lblGeraFirmaVerba.Text = "GERA FIRMA NO CÓDIGO DA VERBA"
        '
        'cboGeraFirmaVerba
        '
        Me.cboGeraFirmaVerba.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGeraFirmaVerba.FormattingEnabled = True
        Me.cboGeraFirmaVerba.Items.AddRange(New Object() {"0 - Não", "1 - Sim"})
        Me.cboGeraFirmaVerba.Location = New System.Drawing.Point(12, 247)
        Me.cboGeraFirmaVerba.Name = "cboGeraFirmaVerba"
        Me.cboGeraFirmaVerba.Size = New System.Drawing.Size(270, 21)
        Me.cboGeraFirmaVerba.TabIndex = 5
        '
        'lblCaminhoXSD
        '
        Me.lblCaminhoXSD.AutoSize = True
        Me.lblCaminhoXSD.Location = New System.Drawing.Point(9, 276)
        Me.lblCaminhoXSD.Name = "lblCaminhoXSD"
        Me.lblCaminhoXSD.Size = New System.Drawing.Size(133, 13)
        Me.lblCaminhoXSD.TabIndex = 26
        Me.lblCaminhoXSD.Text = "CAMINHO XSD COLETOR"
        '
        'txtCaminhoXSD
        '
        Me.txtCaminhoXSD.Location = New System.Drawing.Point(12, 292)
        Me.txtCaminhoXSD.Name = "txtCaminhoXSD"
        Me.txtCaminhoXSD.Size = New System.Drawing.Size(270, 20)
        Me.txtCaminhoXSD.TabIndex = 6
        '
        'btnSalvar
        '
        Me.btnSalvar.Location = New System.Drawing.Point(12, 325)
        Me.btnSalvar.Name = "btnSalvar"
        Me.btnSalvar.Size = New System.Drawing.Size(132, 40)
        Me.btnSalvar.TabIndex = 7
        Me.btnSalvar.Text = "Salvar"
        Me.btnSalvar.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(150, 325)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(132, 40)
        Me.btnCancelar.TabIndex = 8
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'AudespForm
        '
        Me.AcceptButton = Me.btnSalvar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(296, 377)
        Me.Controls.Add(Me.txtCodigo)
        Me.Controls.Add(Me.lblCodigo)
        Me.Controls.Add(Me.txtCadastroEntidade)
        Me.Controls.Add(Me.lblCadastroEntidade)
        Me.Controls.Add(Me.txtNomeEntidade)
        Me.Controls.Add(Me.lblNomeEntidade)
        Me.Controls.Add(Me.cboTipoEntidade)
        Me.Controls.Add(Me.lblTipoEntidade)
        Me.Controls.Add(Me.cboGeraFirma)
        Me.Controls.Add(Me.lblGeraFirma)
        Me.Controls.Add(Me.cboGeraFirmaVerba)
        Me.Controls.Add(Me.lblGeraFirmaVerba)
        Me.Controls.Add(Me.txtCaminhoXSD)
        Me.Controls.Add(Me.lblCaminhoXSD)
        Me.Controls.Add(Me.btnSalvar)
        Me.Controls.Add(Me.btnCancelar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AudespForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Parâmetros AUDESP"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblCodigo As Label
    Friend WithEvents txtCodigo As TextBox
    Friend WithEvents lblCadastroEntidade As Label
    Friend WithEvents txtCadastroEntidade As TextBox
    Friend WithEvents lblNomeEntidade As Label
    Friend WithEvents txtNomeEntidade As TextBox
    Friend WithEvents lblTipoEntidade As Label
    Friend WithEvents cboTipoEntidade As ComboBox
    Friend WithEvents lblGeraFirma As Label
    Friend WithEvents cboGeraFirma As ComboBox
    Friend WithEvents lblGeraFirmaVerba As Label
    Friend WithEvents cboGeraFirmaVerba As ComboBox
    Friend WithEvents lblCaminhoXSD As Label
    Friend WithEvents txtCaminhoXSD As TextBox
    Friend WithEvents btnSalvar As Button
    Friend WithEvents btnCancelar As Button
End Class
