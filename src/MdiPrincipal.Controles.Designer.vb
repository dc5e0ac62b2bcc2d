Partial Class MdiPrincipal
    Inherits System.Windows.Forms.Form

    Private WithEvents pictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label

    Friend WithEvents MenuAccordionControl As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents AquisicaoControlElement As DevExpress.XtraBars.Navigation.AccordionControlElement

    Friend WithEvents atoNormativoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents cargoVagasElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents funcaoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents agentePublicoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents lotacaoHistoricoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents quadroPessoalElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents RemuneracaoControlElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents aposentadoPensionistaElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents verbaRemuneratoriaElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents folhaOrdinariaElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents resumoFolhaElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents pagamentoFolhaElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents folhaSuplementarElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    Friend WithEvents PainelModo As System.Windows.Forms.Panel
    Friend WithEvents lblModo As System.Windows.Forms.Label
    Friend WithEvents LerCSVButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GravarButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblInconsistentes As System.Windows.Forms.Label
    Friend WithEvents lblPendentes As System.Windows.Forms.Label
    Friend WithEvents lblEnviados As System.Windows.Forms.Label
    Friend WithEvents SairButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Friend WithEvents SobreButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents BarraCarregamento As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents lblInvalidos As System.Windows.Forms.Label
    Friend WithEvents lblInvalidosHistorico As System.Windows.Forms.Label
    Friend WithEvents lblInconsistentesHistorico As System.Windows.Forms.Label
    Friend WithEvents lblPendentesHistorico As System.Windows.Forms.Label
    Friend WithEvents lblEnviadoHistorico As System.Windows.Forms.Label
    Friend WithEvents lblTexto As System.Windows.Forms.Label
    Friend WithEvents CSVButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbcRegistrosInvalidos As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbcRegistrosInconsistentes As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbcRegistrosPendentes As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbcRegistrosEnviados As DevExpress.XtraEditors.LabelControl
    Friend WithEvents bgw As System.ComponentModel.BackgroundWorker
    Friend WithEvents pbLoading As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents bgwFolhaOrdinaria As System.ComponentModel.BackgroundWorker
    Friend WithEvents folhaPainel As System.Windows.Forms.Panel
    Friend WithEvents dataPagamentoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents dataPagamentoLabel As System.Windows.Forms.Label
    Friend WithEvents tipoCalculoGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents calculoRescisorioCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents calculoMensalCheckBox As System.Windows.Forms.CheckBox

End Class
