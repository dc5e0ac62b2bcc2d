<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudespImportacaoForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AudespImportacaoForm))
        Me.RibbonPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.RibbonControl1 = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.imprimirButton = New DevExpress.XtraBars.BarButtonItem()
        Me.anexosButton = New DevExpress.XtraBars.BarButtonItem()
        Me.quadroContasCompensacaoButton = New DevExpress.XtraBars.BarButtonItem()
        Me.quadroSuperavitDeficitFinanceiroButton = New DevExpress.XtraBars.BarButtonItem()
        Me.quadroAtivosPassivoFinanceiroPermanentesButton = New DevExpress.XtraBars.BarButtonItem()
        Me.BarCheckItem1 = New DevExpress.XtraBars.BarCheckItem()
        Me.consultaButton = New DevExpress.XtraBars.BarButtonItem()
        Me.relatorioBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.relatorioBarSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.paisagemBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.retratoBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonStatusBar2 = New DevExpress.XtraBars.Ribbon.RibbonStatusBar()
        Me.Label = New System.Windows.Forms.Label()
        Me.mesInicialTextBox = New System.Windows.Forms.TextBox()
        Me.incluirButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.importacaoGridControl = New DevExpress.XtraGrid.GridControl()
        Me.importacaoGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.registrosLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.RibbonControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.importacaoGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.importacaoGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonPage2
        '
        Me.RibbonPage2.Name = "RibbonPage2"
        Me.RibbonPage2.Text = "RibbonPage2"
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "Office 2013 Light Gray"
        '
        'RibbonControl1
        '
        Me.RibbonControl1.ExpandCollapseItem.Id = 0
        Me.RibbonControl1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RibbonControl1.ExpandCollapseItem, Me.imprimirButton, Me.anexosButton, Me.quadroContasCompensacaoButton, Me.quadroSuperavitDeficitFinanceiroButton, Me.quadroAtivosPassivoFinanceiroPermanentesButton, Me.BarCheckItem1, Me.consultaButton, Me.relatorioBarButtonItem, Me.relatorioBarSubItem, Me.BarButtonItem1, Me.retratoBarButtonItem, Me.paisagemBarButtonItem})
        Me.RibbonControl1.Location = New System.Drawing.Point(0, 0)
        Me.RibbonControl1.MaxItemId = 19
        Me.RibbonControl1.Name = "RibbonControl1"
        Me.RibbonControl1.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl1.RibbonCaptionAlignment = DevExpress.XtraBars.Ribbon.RibbonCaptionAlignment.Center
        Me.RibbonControl1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonControlStyle.TabletOffice
        Me.RibbonControl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RibbonControl1.ShowApplicationButton = DevExpress.Utils.DefaultBoolean.[False]
        Me.RibbonControl1.ShowExpandCollapseButton = DevExpress.Utils.DefaultBoolean.[False]
        Me.RibbonControl1.ShowPageHeadersMode = DevExpress.XtraBars.Ribbon.ShowPageHeadersMode.Show
        Me.RibbonControl1.Size = New System.Drawing.Size(1009, 60)
        '
        'imprimirButton
        '
        Me.imprimirButton.Caption = "Imprimir"
        Me.imprimirButton.Id = 2
        Me.imprimirButton.Name = "imprimirButton"
        '
        'anexosButton
        '
        Me.anexosButton.Caption = "Anexos"
        Me.anexosButton.Id = 3
        Me.anexosButton.Name = "anexosButton"
        '
        'quadroContasCompensacaoButton
        '
        Me.quadroContasCompensacaoButton.Caption = "Quadro das Contas de Compensação"
        Me.quadroContasCompensacaoButton.Id = 8
        Me.quadroContasCompensacaoButton.Name = "quadroContasCompensacaoButton"
        '
        'quadroSuperavitDeficitFinanceiroButton
        '
        Me.quadroSuperavitDeficitFinanceiroButton.Caption = "Quadro do Superavit / Deficit Financeiro"
        Me.quadroSuperavitDeficitFinanceiroButton.Id = 9
        Me.quadroSuperavitDeficitFinanceiroButton.Name = "quadroSuperavitDeficitFinanceiroButton"
        '
        'quadroAtivosPassivoFinanceiroPermanentesButton
        '
        Me.quadroAtivosPassivoFinanceiroPermanentesButton.Caption = "Quadro dos Ativos e Passivos Financeiros e Permanentes"
        Me.quadroAtivosPassivoFinanceiroPermanentesButton.Id = 10
        Me.quadroAtivosPassivoFinanceiroPermanentesButton.Name = "quadroAtivosPassivoFinanceiroPermanentesButton"
        '
        'BarCheckItem1
        '
        Me.BarCheckItem1.Caption = "BarCheckItem1"
        Me.BarCheckItem1.Id = 11
        Me.BarCheckItem1.Name = "BarCheckItem1"
        '
        'consultaButton
        '
        Me.consultaButton.Caption = "Confirmar"
        Me.consultaButton.Id = 12
        Me.consultaButton.ImageOptions.Image = My.Resources.Resources.f_check_256_64
        Me.consultaButton.Name = "consultaButton"
        '
        'relatorioBarButtonItem
        '
        Me.relatorioBarButtonItem.Caption = "Relatório"
        Me.relatorioBarButtonItem.Id = 13
        Me.relatorioBarButtonItem.Name = "relatorioBarButtonItem"
        '
        'relatorioBarSubItem
        '
        Me.relatorioBarSubItem.Caption = "Relatório"
        Me.relatorioBarSubItem.Enabled = False
        Me.relatorioBarSubItem.Id = 15
        Me.relatorioBarSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.paisagemBarButtonItem)})
        Me.relatorioBarSubItem.Name = "relatorioBarSubItem"
        '
        'paisagemBarButtonItem
        '
        Me.paisagemBarButtonItem.Caption = "Paisagem"
        Me.paisagemBarButtonItem.Id = 18
        Me.paisagemBarButtonItem.Name = "paisagemBarButtonItem"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "BarButtonItem1"
        Me.BarButtonItem1.Id = 16
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'retratoBarButtonItem
        '
        Me.retratoBarButtonItem.Caption = "Retrato"
        Me.retratoBarButtonItem.Id = 17
        Me.retratoBarButtonItem.Name = "retratoBarButtonItem"
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "RibbonPage1"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.consultaButton)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "RibbonPageGroup1"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "RibbonPageGroup2"
        '
        'RibbonStatusBar2
        '
        Me.RibbonStatusBar2.Location = New System.Drawing.Point(0, 594)
        Me.RibbonStatusBar2.Name = "RibbonStatusBar2"
        Me.RibbonStatusBar2.Ribbon = Me.RibbonControl1
        Me.RibbonStatusBar2.Size = New System.Drawing.Size(1009, 23)
        '
        'Label
        '
        Me.Label.AutoSize = True
        Me.Label.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label.ForeColor = System.Drawing.Color.Blue
        Me.Label.Location = New System.Drawing.Point(136, 9)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(583, 14)
        Me.Label.TabIndex = 6
        Me.Label.Text = "Leiautes disponíveis: Cadastro Histórico de Vagas, Cadastro de Atos Normativos e L" & _
    "otação Agente Público"
        '
        'mesInicialTextBox
        '
        Me.mesInicialTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mesInicialTextBox.Location = New System.Drawing.Point(139, 25)
        Me.mesInicialTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.mesInicialTextBox.MaxLength = 100
        Me.mesInicialTextBox.Name = "mesInicialTextBox"
        Me.mesInicialTextBox.Size = New System.Drawing.Size(755, 20)
        Me.mesInicialTextBox.TabIndex = 7
        '
        'incluirButton
        '
        Me.incluirButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.incluirButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.incluirButton.Image = My.Resources.Resources.consultar
        Me.incluirButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.incluirButton.Location = New System.Drawing.Point(900, 24)
        Me.incluirButton.Name = "incluirButton"
        Me.incluirButton.Size = New System.Drawing.Size(75, 23)
        Me.incluirButton.TabIndex = 11
        Me.incluirButton.Text = "Pesquisar"
        Me.incluirButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.incluirButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(4, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Selecione o Arquivo CSV*"
        '
        'importacaoGridControl
        '
        Me.importacaoGridControl.Location = New System.Drawing.Point(1, 102)
        Me.importacaoGridControl.MainView = Me.importacaoGridView
        Me.importacaoGridControl.Name = "importacaoGridControl"
        Me.importacaoGridControl.Size = New System.Drawing.Size(983, 339)
        Me.importacaoGridControl.TabIndex = 70
        Me.importacaoGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.importacaoGridView})
        '
        'importacaoGridView
        '
        Me.importacaoGridView.GridControl = Me.importacaoGridControl
        Me.importacaoGridView.Name = "importacaoGridView"
        Me.importacaoGridView.OptionsCustomization.AllowColumnMoving = False
        Me.importacaoGridView.OptionsCustomization.AllowColumnResizing = False
        Me.importacaoGridView.OptionsCustomization.AllowFilter = False
        Me.importacaoGridView.OptionsCustomization.AllowGroup = False
        Me.importacaoGridView.OptionsCustomization.AllowSort = False
        Me.importacaoGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.importacaoGridView.OptionsView.ShowColumnHeaders = False
        Me.importacaoGridView.OptionsView.ShowGroupPanel = False
        Me.importacaoGridView.OptionsView.ShowIndicator = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(145, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 73
        Me.Label2.Text = "Tipo de Arquivo:"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.TextBox1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.White
        Me.TextBox1.Location = New System.Drawing.Point(-1, 73)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBox1.MaxLength = 100
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(985, 27)
        Me.TextBox1.TabIndex = 74
        Me.TextBox1.Text = "Visualização dos dados que serão importados"
        '
        'registrosLabel
        '
        Me.registrosLabel.AutoSize = True
        Me.registrosLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.registrosLabel.Location = New System.Drawing.Point(4, 447)
        Me.registrosLabel.Name = "registrosLabel"
        Me.registrosLabel.Size = New System.Drawing.Size(129, 13)
        Me.registrosLabel.TabIndex = 337
        Me.registrosLabel.Text = "0 registro(s) encontrado(s)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBox3)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(1, 463)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(983, 47)
        Me.GroupBox1.TabIndex = 338
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Legenda"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.mesInicialTextBox)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.Label)
        Me.Panel1.Controls.Add(Me.incluirButton)
        Me.Panel1.Controls.Add(Me.registrosLabel)
        Me.Panel1.Controls.Add(Me.importacaoGridControl)
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(12, 66)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(985, 520)
        Me.Panel1.TabIndex = 339
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(6, 20)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(23, 21)
        Me.TextBox2.TabIndex = 0
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(207, 20)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(23, 21)
        Me.TextBox3.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(236, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(179, 13)
        Me.Label3.TabIndex = 74
        Me.Label3.Text = "Registro não cadastrado no sistema"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(35, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(158, 13)
        Me.Label4.TabIndex = 75
        Me.Label4.Text = "Registro cadastrado no sistema"
        '
        'AudespImportacaoForm
        '
        Me.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.Appearance.Options.UseForeColor = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1009, 617)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.RibbonStatusBar2)
        Me.Controls.Add(Me.RibbonControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AudespImportacaoForm"
        Me.Ribbon = Me.RibbonControl1
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.StatusBar = Me.RibbonStatusBar2
        Me.Text = "AUDESP - Importação CSV [AudespImportacaoForm]"
        CType(Me.RibbonControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.importacaoGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.importacaoGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RibbonPage2 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents RibbonControl1 As DevExpress.XtraBars.Ribbon.RibbonControl
    Friend WithEvents imprimirButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents anexosButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents quadroContasCompensacaoButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents quadroSuperavitDeficitFinanceiroButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents quadroAtivosPassivoFinanceiroPermanentesButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarCheckItem1 As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents consultaButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents relatorioBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents relatorioBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents paisagemBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents retratoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonStatusBar2 As DevExpress.XtraBars.Ribbon.RibbonStatusBar
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents mesInicialTextBox As System.Windows.Forms.TextBox
    Friend WithEvents incluirButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents importacaoGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents importacaoGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents registrosLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
