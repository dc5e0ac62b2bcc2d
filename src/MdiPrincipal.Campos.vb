' Holds the state of the form: one dbPrincipal instance, a set of typed lists that each start
' empty when the form is built, and a SQL text field. The constructor builds the designer
' controls, and Dispose releases the designer's component container before passing on to the base
' Form.
Imports System.Security.Cryptography.X509Certificates

Partial Public Class MdiPrincipal
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Protected objPrincipal As New dbPrincipal
    ''' <summary>
    ''' Each list is created by its own initializer, so none of them is ever Nothing and they can be
    ''' filled or cleared without checks.
    ''' </summary>
    Dim quadroPessoalList As New List(Of QuadroPessoal)
    Dim folhaOrdinariaList As New List(Of FolhaOrdinaria)
    Dim folhaSuplementarList As New List(Of FolhaSuplementar)
    ''' <summary>
    ''' FolhaGrid is a separate instance from folhaOrdinariaList even though it holds the same type,
    ''' so changing one list does not change the other.
    ''' </summary>
    Dim FolhaGrid As New List(Of FolhaOrdinaria)
    Dim FolhaGridSuplementar As New List(Of FolhaSuplementar)
    Dim RemuneracaoGrid As New List(Of RemuneracaoAgentePoliticos)
    Dim aposentadoList As New List(Of AposentadoPensionista)
    Dim verbasRemuneratoriaList As New List(Of VerbasRemuneratoria)
    Dim pagamentoFolhaOrdinariaList As New List(Of PagamentoFolhaOrdinaria)
    Dim concessaoList As New List(Of Concessao)
    Dim agentePublicoList As New List(Of AgentePublico)
    Dim lotacaoAgentePublicoList As New List(Of LotacaoAgentePublico)
    Dim historicoAgentePublicoList As New List(Of HistoricoLotacao)
    Dim atoNormativoList As New List(Of AtoNormativo)
    Dim cargoList As New List(Of Cargo)
    Dim cargoRelList As New List(Of CargoRel)
    Dim historicoVagaList As New List(Of HistoricoVaga)
    Dim historicoVagaRelList As New List(Of HistoricoVagaRel)
    Dim funcaoList As New List(Of Funcao)
    Dim funcaoRelList As New List(Of FuncaoRel)
    Dim admissaoEfetivosList As New List(Of AdmissaoEfetivos)
    Dim contTempComProcSelList As New List(Of ContTempComProcSel)
    Dim contTempSemProcSelList As New List(Of ContTempSemProcSel)
    Dim concursoPublicoEfetivoList As New List(Of ConcursoPublicoEfetivo)
    Dim concursoPublicoTemporarioList As New List(Of ConcursoPublicoTemporario)
    Dim convocacaoList As New List(Of Convocacao)
    Dim listaClassificacaoList As New List(Of ListaClassificacao)
    Dim prazoProrrogacaoList As New List(Of PrazoProrrogacao)
    Dim processoSelSimpList As New List(Of ProcessoSeletivoSimplificado)
    Dim aposentadoriaList As New List(Of Aposentadoria)
    Dim apostilaRetApoList As New List(Of ApostilaRetificatoriaAposentadoria)
    Dim apostilaRetCompProvAposList As New List(Of ApostilaRetificatoriaCompProvApos)
    Dim complementoProvAposList As New List(Of ComplementoProventosAposentadoria)
    Dim apostilaRetCompProvPensaoList As New List(Of ApostilaRetificatoriaCompProvPensao)
    Dim apostilaRetPensaoList As New List(Of ApostilaRetificatoriaPensao)
    Dim complementoProvPensaoList As New List(Of ComplementoProventosPensao)
    Dim pensaoList As New List(Of Pensao)
    Dim resumoFolhaOrdinariaList As New List(Of ResumoFolhaOrdinaria)
    ''' <summary>
    ''' resumoList is likewise a separate list from resumoFolhaOrdinariaList.
    ''' </summary>
    Dim resumoList As New List(Of ResumoFolhaOrdinaria)
    ''' <summary>
    ''' Starts as an empty string rather than Nothing.
    ''' </summary>
    Dim sql As String = ""

    ''' <summary>
    ''' InitializeComponent must run here, before any code touches the designer controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Form is disposed even if components.Dispose
        ' throws.
        Try
            ' Managed components are released only on an explicit Dispose call. The null check
            ' covers a form whose designer created no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
