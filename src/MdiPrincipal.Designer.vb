Partial Class MdiPrincipal
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MdiPrincipal))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MenuAccordionControl = New DevExpress.XtraBars.Navigation.AccordionControl()
        Me.AquisicaoControlElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.AtosNormativosControlElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.atoNormativoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.QuadroPessoalControlElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.cargoVagasElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.funcaoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.quadroPessoalElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.QuadroFuncionalControlElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.agentePublicoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.lotacaoHistoricoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.AdmissaoControlElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.AdmissaoEfetivosElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.TemporarioComProcessoSeletivoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.TemporarioSemProcessoSeletivoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ProcessoDeSelecaoControlElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ConcursoPublicoEfetivoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ConcursoPublicoTemporarioElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ConvocacaoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ListaClassificacaoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.PrazoProrrogacaoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ProcessoSeletivoSimplificadoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.AposentadoriaControlElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.aposentadoriaElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ApostilaRetificatoriaAposentadoriaElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ApostilaRetificatoriaComplementoProventosAposentadoriaElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ComplementoProventosAposentadoriaElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.PensaoControlElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ApostilaRetificatoriaComplementoProventosPensaoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ApostilaRetificatoriaPensaoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.ComplementoProventosPensaoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.pensaoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.RemuneracaoControlElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.aposentadoPensionistaElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.verbaRemuneratoriaElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.resumoFolhaElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.folhaOrdinariaElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.folhaSuplementarElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.pagamentoFolhaElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.AgentesPoliticosControlElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.remuneracaoElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.concessaoReajusteElement = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.agruparMovimentoCheckBox = New System.Windows.Forms.CheckBox()
        Me.agruparFirmasCheckBox = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ImprimirButton = New DevExpress.XtraEditors.SimpleButton()
        Me.GerarButton = New DevExpress.XtraEditors.SimpleButton()
        Me.LerCSVButton = New DevExpress.XtraEditors.SimpleButton()
        Me.GravarButton = New DevExpress.XtraEditors.SimpleButton()
        Me.folhaPainel = New System.Windows.Forms.Panel()
        Me.dataPagamentoTextBox = New System.Windows.Forms.TextBox()
        Me.dataPagamentoLabel = New System.Windows.Forms.Label()
        Me.tipoCalculoGroupBox = New System.Windows.Forms.GroupBox()
        Me.decimoTerceiroCheckBox = New System.Windows.Forms.CheckBox()
        Me.calculoRescisorioCheckBox = New System.Windows.Forms.CheckBox()
        Me.calculoMensalCheckBox = New System.Windows.Forms.CheckBox()
        Me.MarqueeBarraCarregamento = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.pbLoading = New DevExpress.XtraEditors.PictureEdit()
        Me.lbcRegistrosInvalidos = New DevExpress.XtraEditors.LabelControl()
        Me.lbcRegistrosInconsistentes = New DevExpress.XtraEditors.LabelControl()
        Me.lbcRegistrosPendentes = New DevExpress.XtraEditors.LabelControl()
        Me.lbcRegistrosEnviados = New DevExpress.XtraEditors.LabelControl()
        Me.lblInvalidosHistorico = New System.Windows.Forms.Label()
        Me.lblInconsistentesHistorico = New System.Windows.Forms.Label()
        Me.lblPendentesHistorico = New System.Windows.Forms.Label()
        Me.lblEnviadoHistorico = New System.Windows.Forms.Label()
        Me.lblInvalidos = New System.Windows.Forms.Label()
        Me.BarraCarregamento = New DevExpress.XtraEditors.ProgressBarControl()
        Me.lblInconsistentes = New System.Windows.Forms.Label()
        Me.lblPendentes = New System.Windows.Forms.Label()
        Me.lblEnviados = New System.Windows.Forms.Label()
        Me.modoTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TxtModo1 = New DevExpress.XtraEditors.LabelControl()
        Me.panelHistorico = New System.Windows.Forms.Panel()
        Me.TxtModo2 = New DevExpress.XtraEditors.LabelControl()
        Me.PainelModo = New System.Windows.Forms.Panel()
        Me.lblModo = New System.Windows.Forms.Label()
        Me.HistoricoGridControl = New DevExpress.XtraGrid.GridControl()
        Me.HistoricoGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.CSVGridControl = New DevExpress.XtraGrid.GridControl()
        Me.CSVGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.pictureBox1 = New System.Windows.Forms.PictureBox()
        Me.SairButton = New DevExpress.XtraEditors.SimpleButton()
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher()
        Me.SobreButton = New DevExpress.XtraEditors.SimpleButton()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.lblTexto = New System.Windows.Forms.Label()
        Me.CSVButton = New DevExpress.XtraEditors.SimpleButton()
        Me.bgw = New System.ComponentModel.BackgroundWorker()
        Me.bgwFolhaOrdinaria = New System.ComponentModel.BackgroundWorker()
        Me.ConfiguracaoButton = New DevExpress.XtraEditors.SimpleButton()
        Me.versaoLabel = New System.Windows.Forms.Label()
        Me.nomeEntidadeLabel = New System.Windows.Forms.Label()
        CType(Me.MenuAccordionControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.folhaPainel.SuspendLayout()
        Me.tipoCalculoGroupBox.SuspendLayout()
        CType(Me.MarqueeBarraCarregamento.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLoading.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarraCarregamento.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.modoTableLayoutPanel.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.panelHistorico.SuspendLayout()
        Me.PainelModo.SuspendLayout()
        CType(Me.HistoricoGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HistoricoGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CSVGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CSVGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel1.Location = New System.Drawing.Point(151, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1, 39)
        Me.Panel1.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label1.Location = New System.Drawing.Point(172, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 23)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Gera XML"
        '
        'MenuAccordionControl
        '
        Me.MenuAccordionControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MenuAccordionControl.Appearance.AccordionControl.BackColor = System.Drawing.SystemColors.Control
        Me.MenuAccordionControl.Appearance.AccordionControl.Options.UseBackColor = True
        Me.MenuAccordionControl.Appearance.Item.Normal.BorderColor = System.Drawing.Color.White
        Me.MenuAccordionControl.Appearance.Item.Normal.Options.UseBorderColor = True
        Me.MenuAccordionControl.Cursor = System.Windows.Forms.Cursors.Default
        Me.MenuAccordionControl.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.AquisicaoControlElement, Me.RemuneracaoControlElement, Me.AgentesPoliticosControlElement})
        Me.MenuAccordionControl.ExpandElementMode = DevExpress.XtraBars.Navigation.ExpandElementMode.[Single]
        Me.MenuAccordionControl.Location = New System.Drawing.Point(-3, 5)
        Me.MenuAccordionControl.Name = "MenuAccordionControl"
        Me.MenuAccordionControl.ScrollBarMode = DevExpress.XtraBars.Navigation.ScrollBarMode.Hidden
        Me.MenuAccordionControl.Size = New System.Drawing.Size(195, 537)
        Me.MenuAccordionControl.TabIndex = 0
        Me.MenuAccordionControl.Text = "Menu"
        '
        'AquisicaoControlElement
        '
        Me.AquisicaoControlElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.AquisicaoControlElement.Appearance.Hovered.ForeColor = System.Drawing.Color.White
        Me.AquisicaoControlElement.Appearance.Hovered.Options.UseBackColor = True
        Me.AquisicaoControlElement.Appearance.Hovered.Options.UseForeColor = True
        Me.AquisicaoControlElement.Appearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.AquisicaoControlElement.Appearance.Normal.ForeColor = System.Drawing.Color.Silver
        Me.AquisicaoControlElement.Appearance.Normal.Options.UseBackColor = True
        Me.AquisicaoControlElement.Appearance.Normal.Options.UseForeColor = True
        Me.AquisicaoControlElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.AquisicaoControlElement.Appearance.Pressed.ForeColor = System.Drawing.Color.White
        Me.AquisicaoControlElement.Appearance.Pressed.Options.UseBackColor = True
        Me.AquisicaoControlElement.Appearance.Pressed.Options.UseForeColor = True
        Me.AquisicaoControlElement.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.AtosNormativosControlElement, Me.QuadroPessoalControlElement, Me.QuadroFuncionalControlElement, Me.AdmissaoControlElement, Me.ProcessoDeSelecaoControlElement, Me.AposentadoriaControlElement, Me.PensaoControlElement})
        Me.AquisicaoControlElement.Expanded = True
        Me.AquisicaoControlElement.Name = "AquisicaoControlElement"
        Me.AquisicaoControlElement.Text = "Aquisição"
        '
        'AtosNormativosControlElement
        '
        Me.AtosNormativosControlElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.AtosNormativosControlElement.Appearance.Hovered.ForeColor = System.Drawing.Color.White
        Me.AtosNormativosControlElement.Appearance.Hovered.Options.UseBackColor = True
        Me.AtosNormativosControlElement.Appearance.Hovered.Options.UseForeColor = True
        Me.AtosNormativosControlElement.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AtosNormativosControlElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.AtosNormativosControlElement.Appearance.Normal.Options.UseFont = True
        Me.AtosNormativosControlElement.Appearance.Normal.Options.UseForeColor = True
        Me.AtosNormativosControlElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.AtosNormativosControlElement.Appearance.Pressed.ForeColor = System.Drawing.Color.White
        Me.AtosNormativosControlElement.Appearance.Pressed.Options.UseBackColor = True
        Me.AtosNormativosControlElement.Appearance.Pressed.Options.UseForeColor = True
        Me.AtosNormativosControlElement.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.atoNormativoElement})
        Me.AtosNormativosControlElement.Name = "AtosNormativosControlElement"
        Me.AtosNormativosControlElement.Text = "Atos Normativos"
        '
        'atoNormativoElement
        '
        Me.atoNormativoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.atoNormativoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.atoNormativoElement.Appearance.Normal.BackColor = System.Drawing.SystemColors.Control
        Me.atoNormativoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.atoNormativoElement.Appearance.Normal.Options.UseBackColor = True
        Me.atoNormativoElement.Appearance.Normal.Options.UseForeColor = True
        Me.atoNormativoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.atoNormativoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.atoNormativoElement.ImageOptions.Image = My.Resources.Resources._05_Atos_Normativos
        Me.atoNormativoElement.Name = "atoNormativoElement"
        Me.atoNormativoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.atoNormativoElement.Text = "Ato Normativo"
        '
        'QuadroPessoalControlElement
        '
        Me.QuadroPessoalControlElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.QuadroPessoalControlElement.Appearance.Hovered.Options.UseBackColor = True
        Me.QuadroPessoalControlElement.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QuadroPessoalControlElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.QuadroPessoalControlElement.Appearance.Normal.Options.UseFont = True
        Me.QuadroPessoalControlElement.Appearance.Normal.Options.UseForeColor = True
        Me.QuadroPessoalControlElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.QuadroPessoalControlElement.Appearance.Pressed.ForeColor = System.Drawing.Color.White
        Me.QuadroPessoalControlElement.Appearance.Pressed.Options.UseBackColor = True
        Me.QuadroPessoalControlElement.Appearance.Pressed.Options.UseForeColor = True
        Me.QuadroPessoalControlElement.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.cargoVagasElement, Me.funcaoElement, Me.quadroPessoalElement})
        Me.QuadroPessoalControlElement.Name = "QuadroPessoalControlElement"
        Me.QuadroPessoalControlElement.Text = "Quadro Pessoal"
        '
        'cargoVagasElement
        '
        Me.cargoVagasElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.cargoVagasElement.Appearance.Hovered.Options.UseBackColor = True
        Me.cargoVagasElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.cargoVagasElement.Appearance.Normal.Options.UseForeColor = True
        Me.cargoVagasElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.cargoVagasElement.Appearance.Pressed.Options.UseBackColor = True
        Me.cargoVagasElement.ImageOptions.Image = My.Resources.Resources._10_
        Me.cargoVagasElement.Name = "cargoVagasElement"
        Me.cargoVagasElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.cargoVagasElement.Text = "Cargo / Histórico de Vagas"
        '
        'funcaoElement
        '
        Me.funcaoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.funcaoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.funcaoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.funcaoElement.Appearance.Normal.Options.UseForeColor = True
        Me.funcaoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.funcaoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.funcaoElement.ImageOptions.Image = My.Resources.Resources._10_
        Me.funcaoElement.Name = "funcaoElement"
        Me.funcaoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.funcaoElement.Text = "Função"
        '
        'quadroPessoalElement
        '
        Me.quadroPessoalElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.quadroPessoalElement.Appearance.Hovered.Options.UseBackColor = True
        Me.quadroPessoalElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.quadroPessoalElement.Appearance.Normal.Options.UseForeColor = True
        Me.quadroPessoalElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.quadroPessoalElement.Appearance.Pressed.Options.UseBackColor = True
        Me.quadroPessoalElement.ImageOptions.Image = My.Resources.Resources._1003
        Me.quadroPessoalElement.Name = "quadroPessoalElement"
        Me.quadroPessoalElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.quadroPessoalElement.Text = "Quadro Pessoal"
        '
        'QuadroFuncionalControlElement
        '
        Me.QuadroFuncionalControlElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.QuadroFuncionalControlElement.Appearance.Hovered.Options.UseBackColor = True
        Me.QuadroFuncionalControlElement.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QuadroFuncionalControlElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.QuadroFuncionalControlElement.Appearance.Normal.Options.UseFont = True
        Me.QuadroFuncionalControlElement.Appearance.Normal.Options.UseForeColor = True
        Me.QuadroFuncionalControlElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.QuadroFuncionalControlElement.Appearance.Pressed.ForeColor = System.Drawing.Color.White
        Me.QuadroFuncionalControlElement.Appearance.Pressed.Options.UseBackColor = True
        Me.QuadroFuncionalControlElement.Appearance.Pressed.Options.UseForeColor = True
        Me.QuadroFuncionalControlElement.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.agentePublicoElement, Me.lotacaoHistoricoElement})
        Me.QuadroFuncionalControlElement.Name = "QuadroFuncionalControlElement"
        Me.QuadroFuncionalControlElement.Text = "Quadro Funcional"
        '
        'agentePublicoElement
        '
        Me.agentePublicoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.agentePublicoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.agentePublicoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.agentePublicoElement.Appearance.Normal.Options.UseForeColor = True
        Me.agentePublicoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.agentePublicoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.agentePublicoElement.ImageOptions.Image = My.Resources.Resources._05_Atos_Normativos
        Me.agentePublicoElement.Name = "agentePublicoElement"
        Me.agentePublicoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.agentePublicoElement.Text = "Agente Público"
        '
        'lotacaoHistoricoElement
        '
        Me.lotacaoHistoricoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lotacaoHistoricoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.lotacaoHistoricoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.lotacaoHistoricoElement.Appearance.Normal.Options.UseForeColor = True
        Me.lotacaoHistoricoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.lotacaoHistoricoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.lotacaoHistoricoElement.ImageOptions.Image = My.Resources.Resources._15
        Me.lotacaoHistoricoElement.Name = "lotacaoHistoricoElement"
        Me.lotacaoHistoricoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.lotacaoHistoricoElement.Text = "Lotação Agente Público"
        '
        'AdmissaoControlElement
        '
        Me.AdmissaoControlElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.AdmissaoControlElement.Appearance.Hovered.Options.UseBackColor = True
        Me.AdmissaoControlElement.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdmissaoControlElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.AdmissaoControlElement.Appearance.Normal.Options.UseFont = True
        Me.AdmissaoControlElement.Appearance.Normal.Options.UseForeColor = True
        Me.AdmissaoControlElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.AdmissaoControlElement.Appearance.Pressed.Options.UseBackColor = True
        Me.AdmissaoControlElement.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.AdmissaoEfetivosElement, Me.TemporarioComProcessoSeletivoElement, Me.TemporarioSemProcessoSeletivoElement})
        Me.AdmissaoControlElement.Expanded = True
        Me.AdmissaoControlElement.Name = "AdmissaoControlElement"
        Me.AdmissaoControlElement.Text = "Admissão"
        '
        'AdmissaoEfetivosElement
        '
        Me.AdmissaoEfetivosElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.AdmissaoEfetivosElement.Appearance.Hovered.Options.UseBackColor = True
        Me.AdmissaoEfetivosElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.AdmissaoEfetivosElement.Appearance.Normal.Options.UseForeColor = True
        Me.AdmissaoEfetivosElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.AdmissaoEfetivosElement.Appearance.Pressed.Options.UseBackColor = True
        Me.AdmissaoEfetivosElement.Name = "AdmissaoEfetivosElement"
        Me.AdmissaoEfetivosElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.AdmissaoEfetivosElement.Text = "Admissão Efetivos"
        '
        'TemporarioComProcessoSeletivoElement
        '
        Me.TemporarioComProcessoSeletivoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.TemporarioComProcessoSeletivoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.TemporarioComProcessoSeletivoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.TemporarioComProcessoSeletivoElement.Appearance.Normal.Options.UseForeColor = True
        Me.TemporarioComProcessoSeletivoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.TemporarioComProcessoSeletivoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.TemporarioComProcessoSeletivoElement.Name = "TemporarioComProcessoSeletivoElement"
        Me.TemporarioComProcessoSeletivoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.TemporarioComProcessoSeletivoElement.Text = "Contratação Temporários Com Processo Seletivo"
        '
        'TemporarioSemProcessoSeletivoElement
        '
        Me.TemporarioSemProcessoSeletivoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.TemporarioSemProcessoSeletivoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.TemporarioSemProcessoSeletivoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.TemporarioSemProcessoSeletivoElement.Appearance.Normal.Options.UseForeColor = True
        Me.TemporarioSemProcessoSeletivoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.TemporarioSemProcessoSeletivoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.TemporarioSemProcessoSeletivoElement.Name = "TemporarioSemProcessoSeletivoElement"
        Me.TemporarioSemProcessoSeletivoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.TemporarioSemProcessoSeletivoElement.Text = "Contratação Temporários Sem Processo Seletivo"
        '
        'ProcessoDeSelecaoControlElement
        '
        Me.ProcessoDeSelecaoControlElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ProcessoDeSelecaoControlElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ProcessoDeSelecaoControlElement.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcessoDeSelecaoControlElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ProcessoDeSelecaoControlElement.Appearance.Normal.Options.UseFont = True
        Me.ProcessoDeSelecaoControlElement.Appearance.Normal.Options.UseForeColor = True
        Me.ProcessoDeSelecaoControlElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.ProcessoDeSelecaoControlElement.Appearance.Pressed.ForeColor = System.Drawing.Color.White
        Me.ProcessoDeSelecaoControlElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ProcessoDeSelecaoControlElement.Appearance.Pressed.Options.UseForeColor = True
        Me.ProcessoDeSelecaoControlElement.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.ConcursoPublicoEfetivoElement, Me.ConcursoPublicoTemporarioElement, Me.ConvocacaoElement, Me.ListaClassificacaoElement, Me.PrazoProrrogacaoElement, Me.ProcessoSeletivoSimplificadoElement})
        Me.ProcessoDeSelecaoControlElement.Name = "ProcessoDeSelecaoControlElement"
        Me.ProcessoDeSelecaoControlElement.Text = "Processo de Seleção"
        '
        'ConcursoPublicoEfetivoElement
        '
        Me.ConcursoPublicoEfetivoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ConcursoPublicoEfetivoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ConcursoPublicoEfetivoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ConcursoPublicoEfetivoElement.Appearance.Normal.Options.UseForeColor = True
        Me.ConcursoPublicoEfetivoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.ConcursoPublicoEfetivoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ConcursoPublicoEfetivoElement.Name = "ConcursoPublicoEfetivoElement"
        Me.ConcursoPublicoEfetivoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ConcursoPublicoEfetivoElement.Text = "Concurso Público Efetivo"
        '
        'ConcursoPublicoTemporarioElement
        '
        Me.ConcursoPublicoTemporarioElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ConcursoPublicoTemporarioElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ConcursoPublicoTemporarioElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ConcursoPublicoTemporarioElement.Appearance.Normal.Options.UseForeColor = True
        Me.ConcursoPublicoTemporarioElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.ConcursoPublicoTemporarioElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ConcursoPublicoTemporarioElement.Name = "ConcursoPublicoTemporarioElement"
        Me.ConcursoPublicoTemporarioElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ConcursoPublicoTemporarioElement.Text = "Concurso Público Temporário"
        '
        'ConvocacaoElement
        '
        Me.ConvocacaoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ConvocacaoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ConvocacaoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ConvocacaoElement.Appearance.Normal.Options.UseForeColor = True
        Me.ConvocacaoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.ConvocacaoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ConvocacaoElement.Name = "ConvocacaoElement"
        Me.ConvocacaoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ConvocacaoElement.Text = "Convocação"
        '
        'ListaClassificacaoElement
        '
        Me.ListaClassificacaoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ListaClassificacaoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ListaClassificacaoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ListaClassificacaoElement.Appearance.Normal.Options.UseForeColor = True
        Me.ListaClassificacaoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.ListaClassificacaoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ListaClassificacaoElement.Name = "ListaClassificacaoElement"
        Me.ListaClassificacaoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ListaClassificacaoElement.Text = "Lista Classificação"
        '
        'PrazoProrrogacaoElement
        '
        Me.PrazoProrrogacaoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.PrazoProrrogacaoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.PrazoProrrogacaoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.PrazoProrrogacaoElement.Appearance.Normal.Options.UseForeColor = True
        Me.PrazoProrrogacaoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.PrazoProrrogacaoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.PrazoProrrogacaoElement.Name = "PrazoProrrogacaoElement"
        Me.PrazoProrrogacaoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.PrazoProrrogacaoElement.Text = "Prazo Prorrogação"
        '
        'ProcessoSeletivoSimplificadoElement
        '
        Me.ProcessoSeletivoSimplificadoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ProcessoSeletivoSimplificadoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ProcessoSeletivoSimplificadoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ProcessoSeletivoSimplificadoElement.Appearance.Normal.Options.UseForeColor = True
        Me.ProcessoSeletivoSimplificadoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.ProcessoSeletivoSimplificadoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ProcessoSeletivoSimplificadoElement.Name = "ProcessoSeletivoSimplificadoElement"
        Me.ProcessoSeletivoSimplificadoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ProcessoSeletivoSimplificadoElement.Text = "Processo Seletivo Simplificado"
        '
        'AposentadoriaControlElement
        '
        Me.AposentadoriaControlElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.AposentadoriaControlElement.Appearance.Hovered.Options.UseBackColor = True
        Me.AposentadoriaControlElement.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AposentadoriaControlElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.AposentadoriaControlElement.Appearance.Normal.Options.UseFont = True
        Me.AposentadoriaControlElement.Appearance.Normal.Options.UseForeColor = True
        Me.AposentadoriaControlElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.AposentadoriaControlElement.Appearance.Pressed.ForeColor = System.Drawing.Color.White
        Me.AposentadoriaControlElement.Appearance.Pressed.Options.UseBackColor = True
        Me.AposentadoriaControlElement.Appearance.Pressed.Options.UseForeColor = True
        Me.AposentadoriaControlElement.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.aposentadoriaElement, Me.ApostilaRetificatoriaAposentadoriaElement, Me.ApostilaRetificatoriaComplementoProventosAposentadoriaElement, Me.ComplementoProventosAposentadoriaElement})
        Me.AposentadoriaControlElement.Name = "AposentadoriaControlElement"
        Me.AposentadoriaControlElement.Text = "Aposentadoria"
        '
        'aposentadoriaElement
        '
        Me.aposentadoriaElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.aposentadoriaElement.Appearance.Hovered.Options.UseBackColor = True
        Me.aposentadoriaElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.aposentadoriaElement.Appearance.Normal.Options.UseForeColor = True
        Me.aposentadoriaElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.aposentadoriaElement.Appearance.Pressed.Options.UseBackColor = True
        Me.aposentadoriaElement.Name = "aposentadoriaElement"
        Me.aposentadoriaElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.aposentadoriaElement.Text = "Aposentadoria"
        '
        'ApostilaRetificatoriaAposentadoriaElement
        '
        Me.ApostilaRetificatoriaAposentadoriaElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ApostilaRetificatoriaAposentadoriaElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ApostilaRetificatoriaAposentadoriaElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ApostilaRetificatoriaAposentadoriaElement.Appearance.Normal.Options.UseForeColor = True
        Me.ApostilaRetificatoriaAposentadoriaElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.ApostilaRetificatoriaAposentadoriaElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ApostilaRetificatoriaAposentadoriaElement.Name = "ApostilaRetificatoriaAposentadoriaElement"
        Me.ApostilaRetificatoriaAposentadoriaElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ApostilaRetificatoriaAposentadoriaElement.Text = "Apostila Retificatória Aposentadoria"
        '
        'ApostilaRetificatoriaComplementoProventosAposentadoriaElement
        '
        Me.ApostilaRetificatoriaComplementoProventosAposentadoriaElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ApostilaRetificatoriaComplementoProventosAposentadoriaElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ApostilaRetificatoriaComplementoProventosAposentadoriaElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ApostilaRetificatoriaComplementoProventosAposentadoriaElement.Appearance.Normal.Options.UseForeColor = True
        Me.ApostilaRetificatoriaComplementoProventosAposentadoriaElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.ApostilaRetificatoriaComplementoProventosAposentadoriaElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ApostilaRetificatoriaComplementoProventosAposentadoriaElement.Name = "ApostilaRetificatoriaComplementoProventosAposentadoriaElement"
        Me.ApostilaRetificatoriaComplementoProventosAposentadoriaElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ApostilaRetificatoriaComplementoProventosAposentadoriaElement.Text = "Apostila Retificatória Complemento Proventos Aposentadoria"
        '
        'ComplementoProventosAposentadoriaElement
        '
        Me.ComplementoProventosAposentadoriaElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ComplementoProventosAposentadoriaElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ComplementoProventosAposentadoriaElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ComplementoProventosAposentadoriaElement.Appearance.Normal.Options.UseForeColor = True
        Me.ComplementoProventosAposentadoriaElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.ComplementoProventosAposentadoriaElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ComplementoProventosAposentadoriaElement.Name = "ComplementoProventosAposentadoriaElement"
        Me.ComplementoProventosAposentadoriaElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ComplementoProventosAposentadoriaElement.Text = "Complemento Proventos Aposentadoria"
        '
        'PensaoControlElement
        '
        Me.PensaoControlElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.PensaoControlElement.Appearance.Hovered.Options.UseBackColor = True
        Me.PensaoControlElement.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PensaoControlElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.PensaoControlElement.Appearance.Normal.Options.UseFont = True
        Me.PensaoControlElement.Appearance.Normal.Options.UseForeColor = True
        Me.PensaoControlElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.PensaoControlElement.Appearance.Pressed.ForeColor = System.Drawing.Color.White
        Me.PensaoControlElement.Appearance.Pressed.Options.UseBackColor = True
        Me.PensaoControlElement.Appearance.Pressed.Options.UseForeColor = True
        Me.PensaoControlElement.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.ApostilaRetificatoriaComplementoProventosPensaoElement, Me.ApostilaRetificatoriaPensaoElement, Me.ComplementoProventosPensaoElement, Me.pensaoElement})
        Me.PensaoControlElement.Expanded = True
        Me.PensaoControlElement.Name = "PensaoControlElement"
        Me.PensaoControlElement.Text = "Pensão"
        '
        'ApostilaRetificatoriaComplementoProventosPensaoElement
        '
        Me.ApostilaRetificatoriaComplementoProventosPensaoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ApostilaRetificatoriaComplementoProventosPensaoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ApostilaRetificatoriaComplementoProventosPensaoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ApostilaRetificatoriaComplementoProventosPensaoElement.Appearance.Normal.Options.UseForeColor = True
        Me.ApostilaRetificatoriaComplementoProventosPensaoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.ApostilaRetificatoriaComplementoProventosPensaoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ApostilaRetificatoriaComplementoProventosPensaoElement.Name = "ApostilaRetificatoriaComplementoProventosPensaoElement"
        Me.ApostilaRetificatoriaComplementoProventosPensaoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ApostilaRetificatoriaComplementoProventosPensaoElement.Text = "Apostila Retificatoria Complemento Proventos Pensao"
        '
        'ApostilaRetificatoriaPensaoElement
        '
        Me.ApostilaRetificatoriaPensaoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ApostilaRetificatoriaPensaoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ApostilaRetificatoriaPensaoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ApostilaRetificatoriaPensaoElement.Appearance.Normal.Options.UseForeColor = True
        Me.ApostilaRetificatoriaPensaoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.ApostilaRetificatoriaPensaoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ApostilaRetificatoriaPensaoElement.Name = "ApostilaRetificatoriaPensaoElement"
        Me.ApostilaRetificatoriaPensaoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ApostilaRetificatoriaPensaoElement.Text = "Apostila Retificatoria Pensao"
        '
        'ComplementoProventosPensaoElement
        '
        Me.ComplementoProventosPensaoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ComplementoProventosPensaoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.ComplementoProventosPensaoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ComplementoProventosPensaoElement.Appearance.Normal.Options.UseForeColor = True
        Me.ComplementoProventosPensaoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.ComplementoProventosPensaoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.ComplementoProventosPensaoElement.Name = "ComplementoProventosPensaoElement"
        Me.ComplementoProventosPensaoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.ComplementoProventosPensaoElement.Text = "Complemento Proventos Pensao"
        '
        'pensaoElement
        '
        Me.pensaoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.pensaoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.pensaoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.pensaoElement.Appearance.Normal.Options.UseForeColor = True
        Me.pensaoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.pensaoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.pensaoElement.Name = "pensaoElement"
        Me.pensaoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.pensaoElement.Text = "Pensão"
        '
        'RemuneracaoControlElement
        '
        Me.RemuneracaoControlElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.RemuneracaoControlElement.Appearance.Hovered.ForeColor = System.Drawing.Color.White
        Me.RemuneracaoControlElement.Appearance.Hovered.Options.UseBackColor = True
        Me.RemuneracaoControlElement.Appearance.Hovered.Options.UseForeColor = True
        Me.RemuneracaoControlElement.Appearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.RemuneracaoControlElement.Appearance.Normal.ForeColor = System.Drawing.Color.Silver
        Me.RemuneracaoControlElement.Appearance.Normal.Options.UseBackColor = True
        Me.RemuneracaoControlElement.Appearance.Normal.Options.UseForeColor = True
        Me.RemuneracaoControlElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.RemuneracaoControlElement.Appearance.Pressed.ForeColor = System.Drawing.Color.White
        Me.RemuneracaoControlElement.Appearance.Pressed.Options.UseBackColor = True
        Me.RemuneracaoControlElement.Appearance.Pressed.Options.UseForeColor = True
        Me.RemuneracaoControlElement.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.aposentadoPensionistaElement, Me.verbaRemuneratoriaElement, Me.resumoFolhaElement, Me.folhaOrdinariaElement, Me.folhaSuplementarElement, Me.pagamentoFolhaElement})
        Me.RemuneracaoControlElement.Name = "RemuneracaoControlElement"
        Me.RemuneracaoControlElement.Text = "Remuneração"
        '
        'aposentadoPensionistaElement
        '
        Me.aposentadoPensionistaElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.aposentadoPensionistaElement.Appearance.Hovered.Options.UseBackColor = True
        Me.aposentadoPensionistaElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.aposentadoPensionistaElement.Appearance.Normal.Options.UseForeColor = True
        Me.aposentadoPensionistaElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.aposentadoPensionistaElement.Appearance.Pressed.Options.UseBackColor = True
        Me.aposentadoPensionistaElement.ImageOptions.Image = My.Resources.Resources._05_Atos_Normativos
        Me.aposentadoPensionistaElement.Name = "aposentadoPensionistaElement"
        Me.aposentadoPensionistaElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.aposentadoPensionistaElement.Text = "Aposentado e Pensionista"
        '
        'verbaRemuneratoriaElement
        '
        Me.verbaRemuneratoriaElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.verbaRemuneratoriaElement.Appearance.Hovered.Options.UseBackColor = True
        Me.verbaRemuneratoriaElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.verbaRemuneratoriaElement.Appearance.Normal.Options.UseForeColor = True
        Me.verbaRemuneratoriaElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.verbaRemuneratoriaElement.Appearance.Pressed.Options.UseBackColor = True
        Me.verbaRemuneratoriaElement.ImageOptions.Image = My.Resources.Resources._10_
        Me.verbaRemuneratoriaElement.Name = "verbaRemuneratoriaElement"
        Me.verbaRemuneratoriaElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.verbaRemuneratoriaElement.Text = "Verbas Remuneratórias"
        '
        'resumoFolhaElement
        '
        Me.resumoFolhaElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.resumoFolhaElement.Appearance.Hovered.Options.UseBackColor = True
        Me.resumoFolhaElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.resumoFolhaElement.Appearance.Normal.Options.UseForeColor = True
        Me.resumoFolhaElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.resumoFolhaElement.Appearance.Pressed.Options.UseBackColor = True
        Me.resumoFolhaElement.ImageOptions.Image = My.Resources.Resources._15
        Me.resumoFolhaElement.Name = "resumoFolhaElement"
        Me.resumoFolhaElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.resumoFolhaElement.Text = "Resumo da Folha Ordinária"
        '
        'folhaOrdinariaElement
        '
        Me.folhaOrdinariaElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.folhaOrdinariaElement.Appearance.Hovered.Options.UseBackColor = True
        Me.folhaOrdinariaElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.folhaOrdinariaElement.Appearance.Normal.Options.UseForeColor = True
        Me.folhaOrdinariaElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.folhaOrdinariaElement.Appearance.Pressed.Options.UseBackColor = True
        Me.folhaOrdinariaElement.ImageOptions.Image = My.Resources.Resources._15
        Me.folhaOrdinariaElement.Name = "folhaOrdinariaElement"
        Me.folhaOrdinariaElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.folhaOrdinariaElement.Text = "Folha Ordinária"
        '
        'folhaSuplementarElement
        '
        Me.folhaSuplementarElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.folhaSuplementarElement.Appearance.Hovered.Options.UseBackColor = True
        Me.folhaSuplementarElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.folhaSuplementarElement.Appearance.Normal.Options.UseForeColor = True
        Me.folhaSuplementarElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.folhaSuplementarElement.Appearance.Pressed.Options.UseBackColor = True
        Me.folhaSuplementarElement.ImageOptions.Image = My.Resources.Resources._20
        Me.folhaSuplementarElement.Name = "folhaSuplementarElement"
        Me.folhaSuplementarElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.folhaSuplementarElement.Text = "Folha Suplementar"
        '
        'pagamentoFolhaElement
        '
        Me.pagamentoFolhaElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.pagamentoFolhaElement.Appearance.Hovered.Options.UseBackColor = True
        Me.pagamentoFolhaElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.pagamentoFolhaElement.Appearance.Normal.Options.UseForeColor = True
        Me.pagamentoFolhaElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.pagamentoFolhaElement.Appearance.Pressed.Options.UseBackColor = True
        Me.pagamentoFolhaElement.ImageOptions.Image = My.Resources.Resources._20
        Me.pagamentoFolhaElement.Name = "pagamentoFolhaElement"
        Me.pagamentoFolhaElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.pagamentoFolhaElement.Text = "Pagamento da Folha Ordinária"
        '
        'AgentesPoliticosControlElement
        '
        Me.AgentesPoliticosControlElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.AgentesPoliticosControlElement.Appearance.Hovered.ForeColor = System.Drawing.Color.White
        Me.AgentesPoliticosControlElement.Appearance.Hovered.Options.UseBackColor = True
        Me.AgentesPoliticosControlElement.Appearance.Hovered.Options.UseForeColor = True
        Me.AgentesPoliticosControlElement.Appearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.AgentesPoliticosControlElement.Appearance.Normal.ForeColor = System.Drawing.Color.Silver
        Me.AgentesPoliticosControlElement.Appearance.Normal.Options.UseBackColor = True
        Me.AgentesPoliticosControlElement.Appearance.Normal.Options.UseForeColor = True
        Me.AgentesPoliticosControlElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.AgentesPoliticosControlElement.Appearance.Pressed.ForeColor = System.Drawing.Color.White
        Me.AgentesPoliticosControlElement.Appearance.Pressed.Options.UseBackColor = True
        Me.AgentesPoliticosControlElement.Appearance.Pressed.Options.UseForeColor = True
        Me.AgentesPoliticosControlElement.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.remuneracaoElement, Me.concessaoReajusteElement})
        Me.AgentesPoliticosControlElement.Name = "AgentesPoliticosControlElement"
        Me.AgentesPoliticosControlElement.Text = "Agentes Políticos"
        '
        'remuneracaoElement
        '
        Me.remuneracaoElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.remuneracaoElement.Appearance.Hovered.Options.UseBackColor = True
        Me.remuneracaoElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.remuneracaoElement.Appearance.Normal.Options.UseForeColor = True
        Me.remuneracaoElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.remuneracaoElement.Appearance.Pressed.Options.UseBackColor = True
        Me.remuneracaoElement.ImageOptions.Image = My.Resources.Resources._10_
        Me.remuneracaoElement.Name = "remuneracaoElement"
        Me.remuneracaoElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.remuneracaoElement.Text = "Remuneração"
        '
        'concessaoReajusteElement
        '
        Me.concessaoReajusteElement.Appearance.Hovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.concessaoReajusteElement.Appearance.Hovered.Options.UseBackColor = True
        Me.concessaoReajusteElement.Appearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.concessaoReajusteElement.Appearance.Normal.Options.UseForeColor = True
        Me.concessaoReajusteElement.Appearance.Pressed.BackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.concessaoReajusteElement.Appearance.Pressed.Options.UseBackColor = True
        Me.concessaoReajusteElement.ImageOptions.Image = My.Resources.Resources._20
        Me.concessaoReajusteElement.Name = "concessaoReajusteElement"
        Me.concessaoReajusteElement.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.concessaoReajusteElement.Text = "Concessão de Reajuste "
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.agruparMovimentoCheckBox)
        Me.Panel2.Controls.Add(Me.agruparFirmasCheckBox)
        Me.Panel2.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel2.Controls.Add(Me.folhaPainel)
        Me.Panel2.Controls.Add(Me.MarqueeBarraCarregamento)
        Me.Panel2.Controls.Add(Me.pbLoading)
        Me.Panel2.Controls.Add(Me.lbcRegistrosInvalidos)
        Me.Panel2.Controls.Add(Me.lbcRegistrosInconsistentes)
        Me.Panel2.Controls.Add(Me.lbcRegistrosPendentes)
        Me.Panel2.Controls.Add(Me.lbcRegistrosEnviados)
        Me.Panel2.Controls.Add(Me.lblInvalidosHistorico)
        Me.Panel2.Controls.Add(Me.lblInconsistentesHistorico)
        Me.Panel2.Controls.Add(Me.lblPendentesHistorico)
        Me.Panel2.Controls.Add(Me.lblEnviadoHistorico)
        Me.Panel2.Controls.Add(Me.lblInvalidos)
        Me.Panel2.Controls.Add(Me.BarraCarregamento)
        Me.Panel2.Controls.Add(Me.lblInconsistentes)
        Me.Panel2.Controls.Add(Me.lblPendentes)
        Me.Panel2.Controls.Add(Me.lblEnviados)
        Me.Panel2.Controls.Add(Me.modoTableLayoutPanel)
        Me.Panel2.Controls.Add(Me.PainelModo)
        Me.Panel2.Controls.Add(Me.MenuAccordionControl)
        Me.Panel2.Controls.Add(Me.HistoricoGridControl)
        Me.Panel2.Controls.Add(Me.CSVGridControl)
        Me.Panel2.Location = New System.Drawing.Point(-1, 61)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1015, 708)
        Me.Panel2.TabIndex = 8
        '
        'agruparMovimentoCheckBox
        '
        Me.agruparMovimentoCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.agruparMovimentoCheckBox.AutoSize = True
        Me.agruparMovimentoCheckBox.Location = New System.Drawing.Point(11, 668)
        Me.agruparMovimentoCheckBox.Name = "agruparMovimentoCheckBox"
        Me.agruparMovimentoCheckBox.Size = New System.Drawing.Size(136, 17)
        Me.agruparMovimentoCheckBox.TabIndex = 47
        Me.agruparMovimentoCheckBox.Text = "Agrupar por Movimento"
        Me.agruparMovimentoCheckBox.UseVisualStyleBackColor = True
        Me.agruparMovimentoCheckBox.Visible = False
        '
        'agruparFirmasCheckBox
        '
        Me.agruparFirmasCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.agruparFirmasCheckBox.AutoSize = True
        Me.agruparFirmasCheckBox.Location = New System.Drawing.Point(11, 686)
        Me.agruparFirmasCheckBox.Name = "agruparFirmasCheckBox"
        Me.agruparFirmasCheckBox.Size = New System.Drawing.Size(139, 17)
        Me.agruparFirmasCheckBox.TabIndex = 46
        Me.agruparFirmasCheckBox.Text = "Agrupar todas as Firmas"
        Me.agruparFirmasCheckBox.UseVisualStyleBackColor = True
        Me.agruparFirmasCheckBox.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 7.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 7.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 7.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ImprimirButton, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GerarButton, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LerCSVButton, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GravarButton, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(196, 656)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(804, 39)
        Me.TableLayoutPanel1.TabIndex = 45
        '
        'ImprimirButton
        '
        Me.ImprimirButton.Appearance.BackColor = System.Drawing.Color.White
        Me.ImprimirButton.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ImprimirButton.Appearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.ImprimirButton.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImprimirButton.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.ImprimirButton.Appearance.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.ImprimirButton.Appearance.Options.UseBackColor = True
        Me.ImprimirButton.Appearance.Options.UseBorderColor = True
        Me.ImprimirButton.Appearance.Options.UseFont = True
        Me.ImprimirButton.Appearance.Options.UseForeColor = True
        Me.ImprimirButton.Appearance.Options.UseTextOptions = True
        Me.ImprimirButton.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ImprimirButton.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.ImprimirButton.AppearanceDisabled.BorderColor = System.Drawing.Color.LightGray
        Me.ImprimirButton.AppearanceDisabled.ForeColor = System.Drawing.Color.LightGray
        Me.ImprimirButton.AppearanceDisabled.Options.UseBorderColor = True
        Me.ImprimirButton.AppearanceDisabled.Options.UseForeColor = True
        Me.ImprimirButton.AppearanceHovered.BackColor = System.Drawing.Color.White
        Me.ImprimirButton.AppearanceHovered.BackColor2 = System.Drawing.Color.White
        Me.ImprimirButton.AppearanceHovered.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.ImprimirButton.AppearanceHovered.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.ImprimirButton.AppearanceHovered.Options.UseBackColor = True
        Me.ImprimirButton.AppearanceHovered.Options.UseBorderColor = True
        Me.ImprimirButton.AppearanceHovered.Options.UseForeColor = True
        Me.ImprimirButton.AppearancePressed.BackColor = System.Drawing.Color.White
        Me.ImprimirButton.AppearancePressed.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.ImprimirButton.AppearancePressed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.ImprimirButton.AppearancePressed.Options.UseBackColor = True
        Me.ImprimirButton.AppearancePressed.Options.UseBorderColor = True
        Me.ImprimirButton.AppearancePressed.Options.UseForeColor = True
        Me.ImprimirButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.ImprimirButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ImprimirButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImprimirButton.Location = New System.Drawing.Point(404, 0)
        Me.ImprimirButton.Margin = New System.Windows.Forms.Padding(0)
        Me.ImprimirButton.Name = "ImprimirButton"
        Me.ImprimirButton.Size = New System.Drawing.Size(195, 39)
        Me.ImprimirButton.TabIndex = 47
        Me.ImprimirButton.Text = "Imprimir"
        '
        'GerarButton
        '
        Me.GerarButton.Appearance.BackColor = System.Drawing.Color.White
        Me.GerarButton.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GerarButton.Appearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.GerarButton.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GerarButton.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.GerarButton.Appearance.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.GerarButton.Appearance.Options.UseBackColor = True
        Me.GerarButton.Appearance.Options.UseBorderColor = True
        Me.GerarButton.Appearance.Options.UseFont = True
        Me.GerarButton.Appearance.Options.UseForeColor = True
        Me.GerarButton.Appearance.Options.UseTextOptions = True
        Me.GerarButton.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GerarButton.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.GerarButton.AppearanceDisabled.BorderColor = System.Drawing.Color.LightGray
        Me.GerarButton.AppearanceDisabled.ForeColor = System.Drawing.Color.LightGray
        Me.GerarButton.AppearanceDisabled.Options.UseBorderColor = True
        Me.GerarButton.AppearanceDisabled.Options.UseForeColor = True
        Me.GerarButton.AppearanceHovered.BackColor = System.Drawing.Color.White
        Me.GerarButton.AppearanceHovered.BackColor2 = System.Drawing.Color.White
        Me.GerarButton.AppearanceHovered.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.GerarButton.AppearanceHovered.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.GerarButton.AppearanceHovered.Options.UseBackColor = True
        Me.GerarButton.AppearanceHovered.Options.UseBorderColor = True
        Me.GerarButton.AppearanceHovered.Options.UseForeColor = True
        Me.GerarButton.AppearancePressed.BackColor = System.Drawing.Color.White
        Me.GerarButton.AppearancePressed.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.GerarButton.AppearancePressed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.GerarButton.AppearancePressed.Options.UseBackColor = True
        Me.GerarButton.AppearancePressed.Options.UseBorderColor = True
        Me.GerarButton.AppearancePressed.Options.UseForeColor = True
        Me.GerarButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.GerarButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.GerarButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GerarButton.Location = New System.Drawing.Point(606, 0)
        Me.GerarButton.Margin = New System.Windows.Forms.Padding(0)
        Me.GerarButton.Name = "GerarButton"
        Me.GerarButton.Size = New System.Drawing.Size(198, 39)
        Me.GerarButton.TabIndex = 14
        Me.GerarButton.Text = "Gerar XML"
        '
        'LerCSVButton
        '
        Me.LerCSVButton.Appearance.BackColor = System.Drawing.Color.White
        Me.LerCSVButton.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LerCSVButton.Appearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.LerCSVButton.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LerCSVButton.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.LerCSVButton.Appearance.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.LerCSVButton.Appearance.Options.UseBackColor = True
        Me.LerCSVButton.Appearance.Options.UseBorderColor = True
        Me.LerCSVButton.Appearance.Options.UseFont = True
        Me.LerCSVButton.Appearance.Options.UseForeColor = True
        Me.LerCSVButton.Appearance.Options.UseTextOptions = True
        Me.LerCSVButton.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.LerCSVButton.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.LerCSVButton.AppearanceHovered.BackColor = System.Drawing.Color.White
        Me.LerCSVButton.AppearanceHovered.BackColor2 = System.Drawing.Color.White
        Me.LerCSVButton.AppearanceHovered.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.LerCSVButton.AppearanceHovered.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.LerCSVButton.AppearanceHovered.Options.UseBackColor = True
        Me.LerCSVButton.AppearanceHovered.Options.UseBorderColor = True
        Me.LerCSVButton.AppearanceHovered.Options.UseForeColor = True
        Me.LerCSVButton.AppearancePressed.BackColor = System.Drawing.Color.White
        Me.LerCSVButton.AppearancePressed.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.LerCSVButton.AppearancePressed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.LerCSVButton.AppearancePressed.Options.UseBackColor = True
        Me.LerCSVButton.AppearancePressed.Options.UseBorderColor = True
        Me.LerCSVButton.AppearancePressed.Options.UseForeColor = True
        Me.LerCSVButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.LerCSVButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LerCSVButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LerCSVButton.Location = New System.Drawing.Point(0, 0)
        Me.LerCSVButton.Margin = New System.Windows.Forms.Padding(0)
        Me.LerCSVButton.Name = "LerCSVButton"
        Me.LerCSVButton.Size = New System.Drawing.Size(195, 39)
        Me.LerCSVButton.TabIndex = 11
        Me.LerCSVButton.Text = "Ler CSV"
        '
        'GravarButton
        '
        Me.GravarButton.Appearance.BackColor = System.Drawing.Color.White
        Me.GravarButton.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GravarButton.Appearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.GravarButton.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GravarButton.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.GravarButton.Appearance.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.GravarButton.Appearance.Options.UseBackColor = True
        Me.GravarButton.Appearance.Options.UseBorderColor = True
        Me.GravarButton.Appearance.Options.UseFont = True
        Me.GravarButton.Appearance.Options.UseForeColor = True
        Me.GravarButton.Appearance.Options.UseTextOptions = True
        Me.GravarButton.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GravarButton.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.GravarButton.AppearanceDisabled.BorderColor = System.Drawing.Color.LightGray
        Me.GravarButton.AppearanceDisabled.ForeColor = System.Drawing.Color.LightGray
        Me.GravarButton.AppearanceDisabled.Options.UseBorderColor = True
        Me.GravarButton.AppearanceDisabled.Options.UseForeColor = True
        Me.GravarButton.AppearanceHovered.BackColor = System.Drawing.Color.White
        Me.GravarButton.AppearanceHovered.BackColor2 = System.Drawing.Color.White
        Me.GravarButton.AppearanceHovered.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.GravarButton.AppearanceHovered.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.GravarButton.AppearanceHovered.Options.UseBackColor = True
        Me.GravarButton.AppearanceHovered.Options.UseBorderColor = True
        Me.GravarButton.AppearanceHovered.Options.UseForeColor = True
        Me.GravarButton.AppearancePressed.BackColor = System.Drawing.Color.White
        Me.GravarButton.AppearancePressed.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.GravarButton.AppearancePressed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.GravarButton.AppearancePressed.Options.UseBackColor = True
        Me.GravarButton.AppearancePressed.Options.UseBorderColor = True
        Me.GravarButton.AppearancePressed.Options.UseForeColor = True
        Me.GravarButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.GravarButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.GravarButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GravarButton.Location = New System.Drawing.Point(202, 0)
        Me.GravarButton.Margin = New System.Windows.Forms.Padding(0)
        Me.GravarButton.Name = "GravarButton"
        Me.GravarButton.Size = New System.Drawing.Size(195, 39)
        Me.GravarButton.TabIndex = 12
        Me.GravarButton.Text = "Importar"
        '
        'folhaPainel
        '
        Me.folhaPainel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.folhaPainel.Controls.Add(Me.dataPagamentoTextBox)
        Me.folhaPainel.Controls.Add(Me.dataPagamentoLabel)
        Me.folhaPainel.Controls.Add(Me.tipoCalculoGroupBox)
        Me.folhaPainel.Location = New System.Drawing.Point(0, 532)
        Me.folhaPainel.Name = "folhaPainel"
        Me.folhaPainel.Size = New System.Drawing.Size(195, 175)
        Me.folhaPainel.TabIndex = 44
        Me.folhaPainel.Visible = False
        '
        'dataPagamentoTextBox
        '
        Me.dataPagamentoTextBox.Location = New System.Drawing.Point(11, 24)
        Me.dataPagamentoTextBox.Name = "dataPagamentoTextBox"
        Me.dataPagamentoTextBox.Size = New System.Drawing.Size(105, 20)
        Me.dataPagamentoTextBox.TabIndex = 3
        '
        'dataPagamentoLabel
        '
        Me.dataPagamentoLabel.AutoSize = True
        Me.dataPagamentoLabel.Location = New System.Drawing.Point(8, 7)
        Me.dataPagamentoLabel.Name = "dataPagamentoLabel"
        Me.dataPagamentoLabel.Size = New System.Drawing.Size(101, 13)
        Me.dataPagamentoLabel.TabIndex = 2
        Me.dataPagamentoLabel.Text = "Data de pagamento"
        '
        'tipoCalculoGroupBox
        '
        Me.tipoCalculoGroupBox.Controls.Add(Me.decimoTerceiroCheckBox)
        Me.tipoCalculoGroupBox.Controls.Add(Me.calculoRescisorioCheckBox)
        Me.tipoCalculoGroupBox.Controls.Add(Me.calculoMensalCheckBox)
        Me.tipoCalculoGroupBox.Location = New System.Drawing.Point(11, 50)
        Me.tipoCalculoGroupBox.Name = "tipoCalculoGroupBox"
        Me.tipoCalculoGroupBox.Size = New System.Drawing.Size(174, 86)
        Me.tipoCalculoGroupBox.TabIndex = 0
        Me.tipoCalculoGroupBox.TabStop = False
        Me.tipoCalculoGroupBox.Text = "Tipo de Calculo"
        '
        'decimoTerceiroCheckBox
        '
        Me.decimoTerceiroCheckBox.AutoSize = True
        Me.decimoTerceiroCheckBox.Location = New System.Drawing.Point(7, 63)
        Me.decimoTerceiroCheckBox.Name = "decimoTerceiroCheckBox"
        Me.decimoTerceiroCheckBox.Size = New System.Drawing.Size(77, 17)
        Me.decimoTerceiroCheckBox.TabIndex = 2
        Me.decimoTerceiroCheckBox.Text = "13° Salário"
        Me.decimoTerceiroCheckBox.UseVisualStyleBackColor = True
        '
        'calculoRescisorioCheckBox
        '
        Me.calculoRescisorioCheckBox.AutoSize = True
        Me.calculoRescisorioCheckBox.Location = New System.Drawing.Point(7, 43)
        Me.calculoRescisorioCheckBox.Name = "calculoRescisorioCheckBox"
        Me.calculoRescisorioCheckBox.Size = New System.Drawing.Size(113, 17)
        Me.calculoRescisorioCheckBox.TabIndex = 1
        Me.calculoRescisorioCheckBox.Text = "Cálculo Rescisório"
        Me.calculoRescisorioCheckBox.UseVisualStyleBackColor = True
        '
        'calculoMensalCheckBox
        '
        Me.calculoMensalCheckBox.AutoSize = True
        Me.calculoMensalCheckBox.Location = New System.Drawing.Point(7, 22)
        Me.calculoMensalCheckBox.Name = "calculoMensalCheckBox"
        Me.calculoMensalCheckBox.Size = New System.Drawing.Size(98, 17)
        Me.calculoMensalCheckBox.TabIndex = 0
        Me.calculoMensalCheckBox.Text = "Cálculo Mensal"
        Me.calculoMensalCheckBox.UseVisualStyleBackColor = True
        '
        'MarqueeBarraCarregamento
        '
        Me.MarqueeBarraCarregamento.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MarqueeBarraCarregamento.EditValue = 0
        Me.MarqueeBarraCarregamento.Location = New System.Drawing.Point(198, 632)
        Me.MarqueeBarraCarregamento.Name = "MarqueeBarraCarregamento"
        Me.MarqueeBarraCarregamento.Properties.LookAndFeel.SkinName = "VS2010"
        Me.MarqueeBarraCarregamento.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.MarqueeBarraCarregamento.Properties.MarqueeAnimationSpeed = 50
        Me.MarqueeBarraCarregamento.Properties.MarqueeWidth = 200
        Me.MarqueeBarraCarregamento.Size = New System.Drawing.Size(802, 18)
        Me.MarqueeBarraCarregamento.TabIndex = 43
        Me.MarqueeBarraCarregamento.Visible = False
        '
        'pbLoading
        '
        Me.pbLoading.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbLoading.Cursor = System.Windows.Forms.Cursors.Default
        Me.pbLoading.EditValue = My.Resources.Resources.loading
        Me.pbLoading.Location = New System.Drawing.Point(200, 59)
        Me.pbLoading.Name = "pbLoading"
        Me.pbLoading.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.pbLoading.Properties.ZoomAccelerationFactor = 1.0R
        Me.pbLoading.Size = New System.Drawing.Size(800, 540)
        Me.pbLoading.TabIndex = 42
        Me.pbLoading.Visible = False
        '
        'lbcRegistrosInvalidos
        '
        Me.lbcRegistrosInvalidos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbcRegistrosInvalidos.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lbcRegistrosInvalidos.Appearance.Image = My.Resources.Resources.Invalid
        Me.lbcRegistrosInvalidos.Appearance.Options.UseForeColor = True
        Me.lbcRegistrosInvalidos.Appearance.Options.UseImage = True
        Me.lbcRegistrosInvalidos.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lbcRegistrosInvalidos.ImageAlignToText = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.lbcRegistrosInvalidos.Location = New System.Drawing.Point(865, 606)
        Me.lbcRegistrosInvalidos.Name = "lbcRegistrosInvalidos"
        Me.lbcRegistrosInvalidos.Size = New System.Drawing.Size(117, 18)
        Me.lbcRegistrosInvalidos.TabIndex = 41
        Me.lbcRegistrosInvalidos.Text = "Registros Inválidos:"
        Me.lbcRegistrosInvalidos.ToolTip = "Registros que estão com informações inválidas na base de dados"
        '
        'lbcRegistrosInconsistentes
        '
        Me.lbcRegistrosInconsistentes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbcRegistrosInconsistentes.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lbcRegistrosInconsistentes.Appearance.Image = My.Resources.Resources.cancel_blue
        Me.lbcRegistrosInconsistentes.Appearance.Options.UseForeColor = True
        Me.lbcRegistrosInconsistentes.Appearance.Options.UseImage = True
        Me.lbcRegistrosInconsistentes.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lbcRegistrosInconsistentes.ImageAlignToText = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.lbcRegistrosInconsistentes.Location = New System.Drawing.Point(687, 606)
        Me.lbcRegistrosInconsistentes.Name = "lbcRegistrosInconsistentes"
        Me.lbcRegistrosInconsistentes.Size = New System.Drawing.Size(144, 18)
        Me.lbcRegistrosInconsistentes.TabIndex = 40
        Me.lbcRegistrosInconsistentes.Text = "Registros Inconsistêntes:"
        Me.lbcRegistrosInconsistentes.ToolTip = "Registros que já foram enviados mas não foram encontrados na base de dados"
        '
        'lbcRegistrosPendentes
        '
        Me.lbcRegistrosPendentes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbcRegistrosPendentes.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lbcRegistrosPendentes.Appearance.Image = My.Resources.Resources.warning
        Me.lbcRegistrosPendentes.Appearance.Options.UseForeColor = True
        Me.lbcRegistrosPendentes.Appearance.Options.UseImage = True
        Me.lbcRegistrosPendentes.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lbcRegistrosPendentes.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbcRegistrosPendentes.ImageAlignToText = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.lbcRegistrosPendentes.Location = New System.Drawing.Point(525, 606)
        Me.lbcRegistrosPendentes.Name = "lbcRegistrosPendentes"
        Me.lbcRegistrosPendentes.Size = New System.Drawing.Size(125, 18)
        Me.lbcRegistrosPendentes.TabIndex = 39
        Me.lbcRegistrosPendentes.Text = "Registros Pendentes:"
        Me.lbcRegistrosPendentes.ToolTip = "Registros aguardando geração do XML. Clique para imprimir"
        '
        'lbcRegistrosEnviados
        '
        Me.lbcRegistrosEnviados.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbcRegistrosEnviados.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lbcRegistrosEnviados.Appearance.Image = My.Resources.Resources.ok
        Me.lbcRegistrosEnviados.Appearance.Options.UseForeColor = True
        Me.lbcRegistrosEnviados.Appearance.Options.UseImage = True
        Me.lbcRegistrosEnviados.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lbcRegistrosEnviados.ImageAlignToText = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.lbcRegistrosEnviados.Location = New System.Drawing.Point(369, 606)
        Me.lbcRegistrosEnviados.Name = "lbcRegistrosEnviados"
        Me.lbcRegistrosEnviados.Size = New System.Drawing.Size(116, 18)
        Me.lbcRegistrosEnviados.TabIndex = 8
        Me.lbcRegistrosEnviados.Text = "Registros Enviados:"
        Me.lbcRegistrosEnviados.ToolTip = "Registros que já foram enviados para o AUDESP"
        '
        'lblInvalidosHistorico
        '
        Me.lblInvalidosHistorico.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInvalidosHistorico.AutoSize = True
        Me.lblInvalidosHistorico.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lblInvalidosHistorico.Location = New System.Drawing.Point(981, 610)
        Me.lblInvalidosHistorico.Name = "lblInvalidosHistorico"
        Me.lblInvalidosHistorico.Size = New System.Drawing.Size(13, 13)
        Me.lblInvalidosHistorico.TabIndex = 36
        Me.lblInvalidosHistorico.Text = "0"
        Me.lblInvalidosHistorico.Visible = False
        '
        'lblInconsistentesHistorico
        '
        Me.lblInconsistentesHistorico.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInconsistentesHistorico.AutoSize = True
        Me.lblInconsistentesHistorico.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lblInconsistentesHistorico.Location = New System.Drawing.Point(830, 610)
        Me.lblInconsistentesHistorico.Name = "lblInconsistentesHistorico"
        Me.lblInconsistentesHistorico.Size = New System.Drawing.Size(13, 13)
        Me.lblInconsistentesHistorico.TabIndex = 31
        Me.lblInconsistentesHistorico.Text = "0"
        Me.lblInconsistentesHistorico.Visible = False
        '
        'lblPendentesHistorico
        '
        Me.lblPendentesHistorico.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPendentesHistorico.AutoSize = True
        Me.lblPendentesHistorico.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lblPendentesHistorico.Location = New System.Drawing.Point(649, 610)
        Me.lblPendentesHistorico.Name = "lblPendentesHistorico"
        Me.lblPendentesHistorico.Size = New System.Drawing.Size(13, 13)
        Me.lblPendentesHistorico.TabIndex = 29
        Me.lblPendentesHistorico.Text = "0"
        Me.lblPendentesHistorico.Visible = False
        '
        'lblEnviadoHistorico
        '
        Me.lblEnviadoHistorico.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEnviadoHistorico.AutoSize = True
        Me.lblEnviadoHistorico.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lblEnviadoHistorico.Location = New System.Drawing.Point(485, 610)
        Me.lblEnviadoHistorico.Name = "lblEnviadoHistorico"
        Me.lblEnviadoHistorico.Size = New System.Drawing.Size(13, 13)
        Me.lblEnviadoHistorico.TabIndex = 27
        Me.lblEnviadoHistorico.Text = "0"
        Me.lblEnviadoHistorico.Visible = False
        '
        'lblInvalidos
        '
        Me.lblInvalidos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInvalidos.AutoSize = True
        Me.lblInvalidos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lblInvalidos.Location = New System.Drawing.Point(981, 610)
        Me.lblInvalidos.Name = "lblInvalidos"
        Me.lblInvalidos.Size = New System.Drawing.Size(13, 13)
        Me.lblInvalidos.TabIndex = 23
        Me.lblInvalidos.Text = "0"
        '
        'BarraCarregamento
        '
        Me.BarraCarregamento.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BarraCarregamento.Location = New System.Drawing.Point(198, 632)
        Me.BarraCarregamento.Name = "BarraCarregamento"
        Me.BarraCarregamento.Properties.LookAndFeel.SkinName = "VS2010"
        Me.BarraCarregamento.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.BarraCarregamento.Properties.Step = 1
        Me.BarraCarregamento.Size = New System.Drawing.Size(802, 18)
        Me.BarraCarregamento.TabIndex = 0
        '
        'lblInconsistentes
        '
        Me.lblInconsistentes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInconsistentes.AutoSize = True
        Me.lblInconsistentes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lblInconsistentes.Location = New System.Drawing.Point(833, 610)
        Me.lblInconsistentes.Name = "lblInconsistentes"
        Me.lblInconsistentes.Size = New System.Drawing.Size(13, 13)
        Me.lblInconsistentes.TabIndex = 19
        Me.lblInconsistentes.Text = "0"
        '
        'lblPendentes
        '
        Me.lblPendentes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPendentes.AutoSize = True
        Me.lblPendentes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lblPendentes.Location = New System.Drawing.Point(649, 610)
        Me.lblPendentes.Name = "lblPendentes"
        Me.lblPendentes.Size = New System.Drawing.Size(13, 13)
        Me.lblPendentes.TabIndex = 17
        Me.lblPendentes.Text = "0"
        '
        'lblEnviados
        '
        Me.lblEnviados.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEnviados.AutoSize = True
        Me.lblEnviados.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lblEnviados.Location = New System.Drawing.Point(485, 610)
        Me.lblEnviados.Name = "lblEnviados"
        Me.lblEnviados.Size = New System.Drawing.Size(13, 13)
        Me.lblEnviados.TabIndex = 15
        Me.lblEnviados.Text = "0"
        '
        'modoTableLayoutPanel
        '
        Me.modoTableLayoutPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.modoTableLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.modoTableLayoutPanel.ColumnCount = 2
        Me.modoTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.modoTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.modoTableLayoutPanel.Controls.Add(Me.Panel3, 0, 0)
        Me.modoTableLayoutPanel.Controls.Add(Me.panelHistorico, 1, 0)
        Me.modoTableLayoutPanel.Location = New System.Drawing.Point(200, 5)
        Me.modoTableLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.modoTableLayoutPanel.Name = "modoTableLayoutPanel"
        Me.modoTableLayoutPanel.RowCount = 1
        Me.modoTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.modoTableLayoutPanel.Size = New System.Drawing.Size(800, 48)
        Me.modoTableLayoutPanel.TabIndex = 7
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(138, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.Panel3.Controls.Add(Me.TxtModo1)
        Me.Panel3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(400, 48)
        Me.Panel3.TabIndex = 40
        '
        'TxtModo1
        '
        Me.TxtModo1.Appearance.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtModo1.Appearance.ForeColor = System.Drawing.Color.White
        Me.TxtModo1.Appearance.Options.UseFont = True
        Me.TxtModo1.Appearance.Options.UseForeColor = True
        Me.TxtModo1.AppearanceHovered.ForeColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.TxtModo1.AppearanceHovered.Options.UseForeColor = True
        Me.TxtModo1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.TxtModo1.Location = New System.Drawing.Point(21, 13)
        Me.TxtModo1.Name = "TxtModo1"
        Me.TxtModo1.Size = New System.Drawing.Size(49, 23)
        Me.TxtModo1.TabIndex = 7
        Me.TxtModo1.Text = "Cargo"
        '
        'panelHistorico
        '
        Me.panelHistorico.BackColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.panelHistorico.Controls.Add(Me.TxtModo2)
        Me.panelHistorico.Cursor = System.Windows.Forms.Cursors.Hand
        Me.panelHistorico.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelHistorico.Location = New System.Drawing.Point(400, 0)
        Me.panelHistorico.Margin = New System.Windows.Forms.Padding(0)
        Me.panelHistorico.Name = "panelHistorico"
        Me.panelHistorico.Size = New System.Drawing.Size(400, 48)
        Me.panelHistorico.TabIndex = 39
        '
        'TxtModo2
        '
        Me.TxtModo2.Appearance.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtModo2.Appearance.ForeColor = System.Drawing.Color.White
        Me.TxtModo2.Appearance.Options.UseFont = True
        Me.TxtModo2.Appearance.Options.UseForeColor = True
        Me.TxtModo2.AppearanceHovered.ForeColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(168, Byte), Integer))
        Me.TxtModo2.AppearanceHovered.Options.UseForeColor = True
        Me.TxtModo2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.TxtModo2.Location = New System.Drawing.Point(25, 13)
        Me.TxtModo2.Name = "TxtModo2"
        Me.TxtModo2.Size = New System.Drawing.Size(154, 23)
        Me.TxtModo2.TabIndex = 8
        Me.TxtModo2.Text = "Histórico de Vagas"
        '
        'PainelModo
        '
        Me.PainelModo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PainelModo.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(138, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.PainelModo.Controls.Add(Me.lblModo)
        Me.PainelModo.Location = New System.Drawing.Point(200, 5)
        Me.PainelModo.Name = "PainelModo"
        Me.PainelModo.Size = New System.Drawing.Size(800, 48)
        Me.PainelModo.TabIndex = 1
        '
        'lblModo
        '
        Me.lblModo.AutoSize = True
        Me.lblModo.BackColor = System.Drawing.Color.Transparent
        Me.lblModo.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModo.ForeColor = System.Drawing.SystemColors.Control
        Me.lblModo.Location = New System.Drawing.Point(17, 13)
        Me.lblModo.Name = "lblModo"
        Me.lblModo.Size = New System.Drawing.Size(56, 23)
        Me.lblModo.TabIndex = 6
        Me.lblModo.Text = "Modo"
        '
        'HistoricoGridControl
        '
        Me.HistoricoGridControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HistoricoGridControl.Location = New System.Drawing.Point(200, 59)
        Me.HistoricoGridControl.MainView = Me.HistoricoGridView
        Me.HistoricoGridControl.Name = "HistoricoGridControl"
        Me.HistoricoGridControl.Size = New System.Drawing.Size(800, 540)
        Me.HistoricoGridControl.TabIndex = 340
        Me.HistoricoGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.HistoricoGridView})
        '
        'HistoricoGridView
        '
        Me.HistoricoGridView.Appearance.EvenRow.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HistoricoGridView.Appearance.EvenRow.Options.UseBackColor = True
        Me.HistoricoGridView.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.HistoricoGridView.Appearance.HeaderPanel.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.HistoricoGridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.HistoricoGridView.GridControl = Me.HistoricoGridControl
        Me.HistoricoGridView.Name = "HistoricoGridView"
        Me.HistoricoGridView.OptionsBehavior.Editable = False
        Me.HistoricoGridView.OptionsFind.FindNullPrompt = "Digite sua pesquisa..."
        Me.HistoricoGridView.OptionsView.ColumnAutoWidth = False
        Me.HistoricoGridView.OptionsView.EnableAppearanceEvenRow = True
        Me.HistoricoGridView.OptionsView.ShowAutoFilterRow = True
        Me.HistoricoGridView.OptionsView.ShowGroupPanel = False
        Me.HistoricoGridView.OptionsView.ShowIndicator = False
        '
        'CSVGridControl
        '
        Me.CSVGridControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CSVGridControl.Location = New System.Drawing.Point(200, 59)
        Me.CSVGridControl.MainView = Me.CSVGridView
        Me.CSVGridControl.Name = "CSVGridControl"
        Me.CSVGridControl.Size = New System.Drawing.Size(800, 540)
        Me.CSVGridControl.TabIndex = 339
        Me.CSVGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.CSVGridView})
        '
        'CSVGridView
        '
        Me.CSVGridView.Appearance.EvenRow.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CSVGridView.Appearance.EvenRow.Options.UseBackColor = True
        Me.CSVGridView.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.CSVGridView.Appearance.HeaderPanel.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.CSVGridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.CSVGridView.GridControl = Me.CSVGridControl
        Me.CSVGridView.Name = "CSVGridView"
        Me.CSVGridView.OptionsBehavior.Editable = False
        Me.CSVGridView.OptionsFind.FindNullPrompt = "Digite sua pesquisa..."
        Me.CSVGridView.OptionsView.ColumnAutoWidth = False
        Me.CSVGridView.OptionsView.EnableAppearanceEvenRow = True
        Me.CSVGridView.OptionsView.ShowAutoFilterRow = True
        Me.CSVGridView.OptionsView.ShowGroupPanel = False
        Me.CSVGridView.OptionsView.ShowIndicator = False
        '
        'pictureBox1
        '
        Me.pictureBox1.Image = My.Resources.Resources.LogoBW
        Me.pictureBox1.Location = New System.Drawing.Point(8, 5)
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.Size = New System.Drawing.Size(138, 50)
        Me.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pictureBox1.TabIndex = 7
        Me.pictureBox1.TabStop = False
        '
        'SairButton
        '
        Me.SairButton.AllowFocus = False
        Me.SairButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SairButton.Appearance.Image = My.Resources.Resources.Sair
        Me.SairButton.Appearance.Options.UseImage = True
        Me.SairButton.AppearanceHovered.Image = My.Resources.Resources.Sair_Red
        Me.SairButton.AppearanceHovered.Options.UseImage = True
        Me.SairButton.AppearancePressed.Image = My.Resources.Resources.Sair_Red
        Me.SairButton.AppearancePressed.Options.UseImage = True
        Me.SairButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.SairButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SairButton.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleLeft
        Me.SairButton.Location = New System.Drawing.Point(966, 18)
        Me.SairButton.Name = "SairButton"
        Me.SairButton.Size = New System.Drawing.Size(30, 29)
        Me.SairButton.TabIndex = 9
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'SobreButton
        '
        Me.SobreButton.AllowFocus = False
        Me.SobreButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SobreButton.Appearance.Image = My.Resources.Resources.About
        Me.SobreButton.Appearance.Options.UseImage = True
        Me.SobreButton.AppearanceHovered.Image = My.Resources.Resources.About_Blue
        Me.SobreButton.AppearanceHovered.Options.UseImage = True
        Me.SobreButton.AppearancePressed.Image = My.Resources.Resources.About_Blue
        Me.SobreButton.AppearancePressed.Options.UseImage = True
        Me.SobreButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.SobreButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SobreButton.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleLeft
        Me.SobreButton.Location = New System.Drawing.Point(929, 18)
        Me.SobreButton.Name = "SobreButton"
        Me.SobreButton.Size = New System.Drawing.Size(31, 29)
        Me.SobreButton.TabIndex = 10
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'lblTexto
        '
        Me.lblTexto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTexto.BackColor = System.Drawing.Color.Transparent
        Me.lblTexto.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTexto.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.lblTexto.Location = New System.Drawing.Point(294, 12)
        Me.lblTexto.Name = "lblTexto"
        Me.lblTexto.Size = New System.Drawing.Size(555, 48)
        Me.lblTexto.TabIndex = 11
        Me.lblTexto.Text = "Aguardando a leitura do CSV de Histórico de Vagas!"
        Me.lblTexto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CSVButton
        '
        Me.CSVButton.AllowFocus = False
        Me.CSVButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CSVButton.Appearance.Image = My.Resources.Resources.CSVON
        Me.CSVButton.Appearance.Options.UseImage = True
        Me.CSVButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.CSVButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CSVButton.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleLeft
        Me.CSVButton.Location = New System.Drawing.Point(896, 18)
        Me.CSVButton.Name = "CSVButton"
        Me.CSVButton.Size = New System.Drawing.Size(25, 31)
        Me.CSVButton.TabIndex = 12
        Me.CSVButton.ToolTip = "Clique se for a primeira vez que enviará o arquivo XML"
        '
        'ConfiguracaoButton
        '
        Me.ConfiguracaoButton.AllowFocus = False
        Me.ConfiguracaoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConfiguracaoButton.Appearance.Image = My.Resources.Resources.config_off
        Me.ConfiguracaoButton.Appearance.Options.UseImage = True
        Me.ConfiguracaoButton.AppearanceHovered.Image = My.Resources.Resources.config_on2
        Me.ConfiguracaoButton.AppearanceHovered.Options.UseImage = True
        Me.ConfiguracaoButton.AppearancePressed.Image = My.Resources.Resources.config_on2
        Me.ConfiguracaoButton.AppearancePressed.Options.UseImage = True
        Me.ConfiguracaoButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ConfiguracaoButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ConfiguracaoButton.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleLeft
        Me.ConfiguracaoButton.Location = New System.Drawing.Point(860, 18)
        Me.ConfiguracaoButton.Name = "ConfiguracaoButton"
        Me.ConfiguracaoButton.Size = New System.Drawing.Size(31, 29)
        Me.ConfiguracaoButton.TabIndex = 13
        Me.ConfiguracaoButton.Visible = False
        '
        'versaoLabel
        '
        Me.versaoLabel.AutoSize = True
        Me.versaoLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.versaoLabel.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.versaoLabel.Location = New System.Drawing.Point(173, 30)
        Me.versaoLabel.Name = "versaoLabel"
        Me.versaoLabel.Size = New System.Drawing.Size(44, 14)
        Me.versaoLabel.TabIndex = 14
        Me.versaoLabel.Text = "Versão"
        '
        'nomeEntidadeLabel
        '
        Me.nomeEntidadeLabel.AutoSize = True
        Me.nomeEntidadeLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nomeEntidadeLabel.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.nomeEntidadeLabel.Location = New System.Drawing.Point(173, 46)
        Me.nomeEntidadeLabel.Name = "nomeEntidadeLabel"
        Me.nomeEntidadeLabel.Size = New System.Drawing.Size(0, 14)
        Me.nomeEntidadeLabel.TabIndex = 15
        '
        'MdiPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1013, 768)
        Me.ControlBox = False
        Me.Controls.Add(Me.nomeEntidadeLabel)
        Me.Controls.Add(Me.versaoLabel)
        Me.Controls.Add(Me.ConfiguracaoButton)
        Me.Controls.Add(Me.CSVButton)
        Me.Controls.Add(Me.lblTexto)
        Me.Controls.Add(Me.SobreButton)
        Me.Controls.Add(Me.SairButton)
        Me.Controls.Add(Me.pictureBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MdiPrincipal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.MenuAccordionControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.folhaPainel.ResumeLayout(False)
        Me.folhaPainel.PerformLayout()
        Me.tipoCalculoGroupBox.ResumeLayout(False)
        Me.tipoCalculoGroupBox.PerformLayout()
        CType(Me.MarqueeBarraCarregamento.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLoading.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarraCarregamento.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.modoTableLayoutPanel.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.panelHistorico.ResumeLayout(False)
        Me.panelHistorico.PerformLayout()
        Me.PainelModo.ResumeLayout(False)
        Me.PainelModo.PerformLayout()
        CType(Me.HistoricoGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HistoricoGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CSVGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CSVGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
