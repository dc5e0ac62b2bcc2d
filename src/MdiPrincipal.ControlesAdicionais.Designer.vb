Partial Class MdiPrincipal
    Inherits System.Windows.Forms.Form

    Friend WithEvents decimoTerceiroCheckBox As System.Windows.Forms.CheckBox
  Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents MarqueeBarraCarregamento As DevExpress.XtraEditors.MarqueeProgressBarControl
  Friend WithEvents modoTableLayoutPanel As TableLayoutPanel
  Friend WithEvents Panel3 As Panel
  Friend WithEvents TxtModo1 As DevExpress.XtraEditors.LabelControl
  Friend WithEvents panelHistorico As Panel
  Friend WithEvents TxtModo2 As DevExpress.XtraEditors.LabelControl
  Friend WithEvents AgentesPoliticosControlElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents remuneracaoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents concessaoReajusteElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents ConfiguracaoButton As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents agruparFirmasCheckBox As CheckBox
  Friend WithEvents ImprimirButton As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents GerarButton As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents versaoLabel As Label
  Friend WithEvents nomeEntidadeLabel As Label
  Friend WithEvents agruparMovimentoCheckBox As CheckBox
  Friend WithEvents ConcursoPublicoEfetivoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents aposentadoriaElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents pensaoElement As DevExpress.XtraBars.Navigation.AccordionControlElement


  Friend WithEvents AtosNormativosControlElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents QuadroPessoalControlElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents QuadroFuncionalControlElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents ProcessoDeSelecaoControlElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents AposentadoriaControlElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents PensaoControlElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents AdmissaoControlElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents AdmissaoEfetivosElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents TemporarioComProcessoSeletivoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents TemporarioSemProcessoSeletivoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents ConcursoPublicoTemporarioElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents ConvocacaoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents ListaClassificacaoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents PrazoProrrogacaoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents ProcessoSeletivoSimplificadoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents ApostilaRetificatoriaAposentadoriaElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents ApostilaRetificatoriaComplementoProventosAposentadoriaElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents ComplementoProventosAposentadoriaElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents ApostilaRetificatoriaComplementoProventosPensaoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
  Friend WithEvents ApostilaRetificatoriaPensaoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
End Class
