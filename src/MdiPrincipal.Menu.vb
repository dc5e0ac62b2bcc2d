' Main-form event handlers: start-up, exit confirmation, and one menu-click handler per mode,
' numbered 1 to 16. Load connects to the database, sizes the window and puts the screen in a "no
' mode selected" state; Shown may close the program at once. Each click handler sets the shared
' Modo field (and SubModo for the two-tab modes), clears the grids only when the mode actually
' changes, and shows either the single caption or the two-tab header. It also resets the payroll
' panel and its per-mode lists, and finally calls MostraGridCSV and Habilita.
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking2010.Customization
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Partial Public Class MdiPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps run in a fixed order: version label, command-line arguments, window sizing, database
    ''' connection, default control state, grid display, variable loading, entity name, and finally
    ''' the INI path.
    ''' </summary>
    Private Sub MdiPrincipal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        versaoLabel.Text = "Versão: " & My.Application.Info.Version.ToString()

        GetCommandLineArgs()
        ''CONFIGURAR TAMANHO DO DESKTOP
        Me.Left = 0
        Me.Top = 0
        Me.Size = Screen.PrimaryScreen.WorkingArea.Size


        ' Only two results are handled. "ERRADO" shows a message, and "CONFIG" opens the
        ' configuration form modally, blocking until it closes. Any other value passes silently,
        ' and in every case the rest of Load still runs.
        Dim resultadoConexao As String = CONECTA_SQL()
        If resultadoConexao = "ERRADO" Then
            MsgBox("ERRO DE CONEXÃO")
        ElseIf resultadoConexao = "CONFIG" Then
            FrmConfiguracao.ShowDialog()
        End If
        lblTexto.Visible = False


        ' No mode is selected yet. GravarButton starts enabled while Gerar and Imprimir stay
        ' disabled, and the single-caption panel is shown in place of the two-tab header.
        lblModo.Text = "Selecione um Modo!"
        GravarButton.Enabled = True
        Me.GerarButton.Enabled = False
        Me.ImprimirButton.Enabled = False

        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True


        Me.MostraGridCSV()
        objPrincipal.CarregaVariaveis()
        ' NomeEntidade is read only after CarregaVariaveis has run, and Shown checks the same
        ' field to decide whether the program may stay open.
        nomeEntidadeLabel.Text = NomeEntidade
        ' CaminhoB is assigned only after CONECTA_SQL has already run in this handler, so this
        ' read cannot influence the connection attempt above.
        CaminhoB = LeArquivoINI("C:\SyveLio\Folha.ini", "CaminhoBancoDados", 1, "")

    End Sub

    ''' <summary>
    ''' Shown fires after Load, once the form is on screen. An empty NomeEntidade ends the program
    ''' before the user can pick a mode.
    ''' </summary>
    Private Sub MdiPrincipal_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If NomeEntidade = "" Then
            ' An Information-style MsgBox has only an OK button, so this comparison is true
            ' whenever the box is dismissed.
            If (MsgBox("Corrija no Cadastro da Entidade > Parâmetros > AUDESP.", MsgBoxStyle.Information) = vbOK) Then
                ' FecharPrograma must be set before Close, because FormClosing asks for
                ' confirmation only while it is False. Exit Sub also skips collapsing the menu
                ' groups.
                FecharPrograma = True
                Me.Close()
                Exit Sub
            End If
        End If
        Me.AquisicaoControlElement.Expanded = False
        Me.AdmissaoControlElement.Expanded = False
    End Sub


    ''' <summary>
    ''' Every close attempt passes through here, including the one started by Shown. The
    ''' confirmation flyout appears only when FecharPrograma is False.
    ''' </summary>
    Private Sub MdiPrincipal_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If FecharPrograma = False Then

            Dim action As New FlyoutAction With {.Caption = "Você esta saindo do Gera XML!", .Description = "Deseja realmente sair?"}
            Dim cmdOK As New FlyoutCommand() With {.Text = "Sim", .Result = System.Windows.Forms.DialogResult.Yes}
            Dim cmdCancel As New FlyoutCommand() With {.Text = "Cancelar", .Result = System.Windows.Forms.DialogResult.No}
            action.Commands.Add(cmdOK)
            action.Commands.Add(cmdCancel)
            Dim properties = New FlyoutProperties With {.ButtonSize = New System.Drawing.Size(100, 40), .Style = FlyoutStyle.MessageBox}


            ' FlyoutDialog.Show blocks until the flyout closes and returns the Result of the
            ' command that was clicked. canCloseFunc decides whether a given result may close it.
            Dim result As DialogResult = FlyoutDialog.Show(Me, action, properties, AddressOf canCloseFunc)
            If result = System.Windows.Forms.DialogResult.Yes Then
                e.Cancel = False
                ' The payroll panel is hidden only when the close is confirmed, so a cancelled
                ' close leaves the current mode usable.
                Me.folhaPainel.Visible = False
            Else
                ' Any answer other than "Sim" cancels the close. FecharPrograma is left untouched,
                ' so the next close attempt asks again.
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Allows the flyout to close for any result except None, so it stays open until one of the two
    ''' commands sets Yes or No.
    ''' </summary>
    Private Shared Function canCloseFunc(ByVal parameter As DialogResult) As Boolean
        Return parameter <> DialogResult.None
    End Function

    ''' <summary>
    ''' Every mode handler follows this pattern. Clicking the mode already active keeps the loaded
    ''' grid data, while switching modes clears it. For example, with Modo = 1 a second click here
    ''' keeps the grid, but coming from Modo = 2 the columns, data source and progress bar are
    ''' reset.
    ''' </summary>
    Private Sub atoNormativoElement_Click(sender As Object, e As EventArgs) Handles atoNormativoElement.Click
        If Modo <> 1 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            ' Resetting the progress bar to 0 matches the emptied grid, so the bar does not show
            ' progress from the previous mode.
            BarraCarregamento.EditValue = 0


        End If
        ' Modo is assigned only after the comparison above. Setting it first would make the check
        ' always false, and data from the previous mode would never be cleared.
        Modo = 1

        Me.GerarButton.Enabled = False
        Me.ImprimirButton.Enabled = False
        lblModo.Visible = True
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        ' The If is equivalent to assigning False directly. Either way the payroll panel ends
        ' hidden for this mode.
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If
        ' MostraGridCSV and Habilita run after Modo holds the new value, so any reading of Modo
        ' inside them sees this mode.
        Me.MostraGridCSV()
        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV de Atos Normativos!"
        lblModo.Text = "Ato Normativo"


    End Sub

    ''' <summary>
    ''' Mode 2 repeats the mode 1 sequence and differs only in its number and caption texts.
    ''' </summary>
    Private Sub agentePublicoElement_Click(sender As Object, e As EventArgs) Handles agentePublicoElement.Click
        If Modo <> 2 Then


            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0


        End If

        Modo = 2
        Me.lblModo.Visible = True
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If
        Me.MostraGridCSV()
        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV de Quadro Funcional!"
        lblModo.Text = "Agente Público"
    End Sub

    ''' <summary>
    ''' Mode 3 has two sub-views, so on a mode change it clears the history grid as well as the CSV
    ''' grid.
    ''' </summary>
    Private Sub cargoVagasElement_Click(sender As Object, e As EventArgs) Handles cargoVagasElement.Click
        If Modo <> 3 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            HistoricoGridView.Columns.Clear()
            HistoricoGridControl.DataSource = Nothing
            HistoricoGridControl.RefreshDataSource()
            HistoricoGridView.RefreshData()
            BarraCarregamento.EditValue = 0

        End If

        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        Modo = 3
        ' SubModo = 1 selects the first tab. It is assigned again further down, and both
        ' assignments give the same value.
        SubModo = 1

        Me.MostraGridCSV()

        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV de Quadro Pessoal!"
        lblModo.Text = "Cargo"
        ' The caption text is set but hidden. In this mode the two-tab header
        ' (modoTableLayoutPanel) takes the place of PainelModo.
        lblModo.Visible = False
        TxtModo1.Visible = True
        TxtModo1.Text = "Cargo"
        TxtModo2.Visible = True
        TxtModo2.Text = "Histórico de Vagas"
        Me.modoTableLayoutPanel.Visible = True
        Me.PainelModo.Visible = False
        ' Active-tab styling: TxtModo1 gets white text on the darker Panel3 colour, and TxtModo2
        ' gets light-grey text on the lighter panelHistorico colour. Together these mark the first
        ' tab as selected, consistent with SubModo = 1.
        TxtModo1.Appearance.ForeColor = Color.White
        TxtModo2.Appearance.ForeColor = Color.LightGray
        Panel3.BackColor = Color.FromArgb(85, 138, 227)
        panelHistorico.BackColor = Color.FromArgb(146, 192, 243)
        SubModo = 1
        ' folhaPainel is already hidden by the check above, so this assignment leaves its state
        ' unchanged.
        Me.folhaPainel.Visible = False


    End Sub

    ''' <summary>
    ''' Mode 4 shows the same waiting text as mode 3 but uses the single-caption layout.
    ''' </summary>
    Private Sub funcaoElement_Click(sender As Object, e As EventArgs) Handles funcaoElement.Click
        If Modo <> 4 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0

        End If

        Modo = 4
        Me.GerarButton.Enabled = False
        Me.ImprimirButton.Enabled = False
        lblModo.Visible = True
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If
        Me.MostraGridCSV()
        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV de Quadro Pessoal!"
        lblModo.Text = "Função"
    End Sub

    ''' <summary>
    ''' Mode 5 is the second two-tab mode. Like mode 3, it clears both grids on a mode change and
    ''' starts on the first tab with the same colour scheme.
    ''' </summary>
    Private Sub lotacaoHistoricoElement_Click(sender As Object, e As EventArgs) Handles lotacaoHistoricoElement.Click
        If Modo <> 5 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            HistoricoGridView.Columns.Clear()
            HistoricoGridControl.DataSource = Nothing
            HistoricoGridControl.RefreshDataSource()
            HistoricoGridView.RefreshData()
            BarraCarregamento.EditValue = 0

        End If
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False
        Modo = 5
        ' SubModo is set to 1 before the header is built and again at the end, so the first tab is
        ' the active one whichever mode and tab were active before.
        SubModo = 1
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If
        Me.MostraGridCSV()

        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV de Quadro Funcional!"
        lblModo.Text = "Lotação de Agente Público"
        lblModo.Visible = False
        TxtModo1.Visible = True
        TxtModo1.Text = "Lotação de Agente Público"
        TxtModo2.Visible = True
        TxtModo2.Text = "Histórico de Lotação"
        Me.modoTableLayoutPanel.Visible = True
        Me.PainelModo.Visible = False
        TxtModo1.Appearance.ForeColor = Color.White
        TxtModo2.Appearance.ForeColor = Color.LightGray
        Panel3.BackColor = Color.FromArgb(85, 138, 227)
        panelHistorico.BackColor = Color.FromArgb(146, 192, 243)
        SubModo = 1
    End Sub

    ''' <summary>
    ''' Mode 6 follows the mode 1 sequence. Its waiting text refers to a database read rather than a
    ''' CSV file.
    ''' </summary>
    Private Sub quadroPessoalElement_Click(sender As Object, e As EventArgs) Handles quadroPessoalElement.Click
        If Modo <> 6 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0

        End If

        Me.GerarButton.Enabled = False
        Me.ImprimirButton.Enabled = False

        Modo = 6
        lblModo.Visible = True
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        modoTableLayoutPanel.Visible = False
        PainelModo.Visible = True
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If
        Me.MostraGridCSV()

        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura da Base de Dados de Quadro Pessoal!"
        lblModo.Text = "Quadro Pessoal"
    End Sub

    ''' <summary>
    ''' From mode 7 through mode 14 the handlers do not touch GerarButton or ImprimirButton, so
    ''' their enabled state is not changed here.
    ''' </summary>
    Private Sub aposentadoPensionistaElement_Click(sender As Object, e As EventArgs) Handles aposentadoPensionistaElement.Click
        If Modo <> 7 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0

        End If

        Modo = 7
        lblModo.Visible = True
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If
        Me.MostraGridCSV()

        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura da base de dados de Aposentado e Pensionista!"
        lblModo.Text = "Aposentado e Pensionista"
    End Sub


    ''' <summary>
    ''' Mode 8 shows folhaPainel unconditionally but does not reset the payment-date field, the
    ''' checkboxes or any of the payroll lists, so whatever values they held from the previous mode
    ''' remain.
    ''' </summary>
    Private Sub verbaRemuneratoriaElement_Click(sender As Object, e As EventArgs) Handles verbaRemuneratoriaElement.Click
        If Modo <> 8 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0

        End If

        Modo = 8
        lblModo.Visible = True
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        folhaPainel.Visible = True
        Me.MostraGridCSV()

        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura da base de dados da Verbas Remuneratórias!"
        lblModo.Text = "Verbas Remuneratórias"
    End Sub

    ''' <summary>
    ''' Mode 9 starts a new, empty folhaOrdinariaList on every click, even when mode 9 is already
    ''' active, so previously read entries are discarded.
    ''' </summary>
    Private Sub folhaOrdinariaElement_Click(sender As Object, e As EventArgs) Handles folhaOrdinariaElement.Click
        If Modo <> 9 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0

        End If
        Modo = 9
        lblModo.Visible = True
        ' This copies lblModo's caption before it is updated at the end of this handler, so
        ' TxtModo1 receives the previous mode's caption. For example, coming from mode 8 it gets
        ' "Verbas Remuneratórias". TxtModo1 is hidden in this mode anyway.
        TxtModo1.Text = lblModo.Text
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        Me.folhaPainel.Visible = True
        folhaOrdinariaList = New List(Of FolhaOrdinaria)
        ' DoEvents processes queued window messages, so the newly shown payroll panel can repaint
        ' before the remaining controls are reset.
        Application.DoEvents()
        dataPagamentoTextBox.Text = ""
        dataPagamentoLabel.Visible = False
        dataPagamentoTextBox.Visible = False
        ' Checkbox state for this mode: the monthly box is forced on and locked, the termination
        ' box is checked but its enabled state is left as it was, and the 13th-salary box is
        ' locked off. The payment date is cleared and hidden.
        calculoMensalCheckBox.Checked = True
        calculoMensalCheckBox.Enabled = False
        calculoRescisorioCheckBox.Checked = True
        decimoTerceiroCheckBox.Enabled = False
        decimoTerceiroCheckBox.Checked = False

        Me.MostraGridCSV()
        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura da base de dados da Folha Ordinária!"
        lblModo.Text = "Folha Ordinária"
    End Sub

    ''' <summary>
    ''' Mode 10 hides the payroll panel and does not reset any payroll list.
    ''' </summary>
    Private Sub resumoFolhaElement_Click(sender As Object, e As EventArgs) Handles resumoFolhaElement.Click
        If Modo <> 10 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0

        End If

        Modo = 10
        lblModo.Visible = True
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If
        Me.MostraGridCSV()

        Me.Habilita()
        ' agruparMovimentoCheckBox is made visible after Habilita has run, so its visibility when
        ' this handler ends is True.
        Me.agruparMovimentoCheckBox.Visible = True
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura da base de dados do Resumo da Folha Ordinária!"
        lblModo.Text = "Resumo da Folha Ordinária"
    End Sub

    ''' <summary>
    ''' Mode 11 starts a new, empty pagamentoFolhaOrdinariaList on every click, discarding entries
    ''' read before.
    ''' </summary>
    Private Sub pagamentoFolhaElement_Click(sender As Object, e As EventArgs) Handles pagamentoFolhaElement.Click
        If Modo <> 11 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0
        End If

        Modo = 11
        lblModo.Visible = True
        TxtModo1.Text = lblModo.Text
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        modoTableLayoutPanel.Visible = False
        PainelModo.Visible = True
        folhaPainel.Visible = True
        pagamentoFolhaOrdinariaList = New List(Of PagamentoFolhaOrdinaria)
        Application.DoEvents()
        ' Here the payment date is shown and cleared. The monthly box is locked on, and the
        ' termination and 13th-salary boxes are enabled and unchecked for the user to choose.
        dataPagamentoLabel.Visible = True
        dataPagamentoTextBox.Visible = True
        dataPagamentoTextBox.Text = ""
        calculoMensalCheckBox.Checked = True
        calculoMensalCheckBox.Enabled = False
        calculoRescisorioCheckBox.Enabled = True
        calculoRescisorioCheckBox.Checked = False
        decimoTerceiroCheckBox.Enabled = True
        decimoTerceiroCheckBox.Checked = False

        Me.MostraGridCSV()

        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura da base de dados do Pagamento da Folha Ordinária!"
        lblModo.Text = "Pagamento da Folha Ordinária"
    End Sub

    ''' <summary>
    ''' Mode 12 starts a new, empty folhaSuplementarList on every click.
    ''' </summary>
    Private Sub folhaSuplementarElement_Click(sender As Object, e As EventArgs) Handles folhaSuplementarElement.Click
        If Modo <> 12 Then


            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0


        End If

        Modo = 12
        lblModo.Visible = True
        TxtModo1.Text = lblModo.Text
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        Me.folhaPainel.Visible = True
        folhaSuplementarList = New List(Of FolhaSuplementar)
        Application.DoEvents()
        dataPagamentoTextBox.Text = ""
        dataPagamentoLabel.Visible = True
        dataPagamentoTextBox.Visible = True
        ' Focus is requested only after the text box has been made visible. Focus cannot move to a
        ' hidden control, so reversing the order would leave focus where it was.
        dataPagamentoTextBox.Focus()
        ' All three boxes are unchecked, and the monthly and 13th-salary boxes are enabled. The
        ' termination box's enabled state is not changed here, so it keeps whatever the previous
        ' mode set.
        calculoMensalCheckBox.Checked = False
        calculoMensalCheckBox.Enabled = True
        calculoRescisorioCheckBox.Checked = False
        decimoTerceiroCheckBox.Checked = False
        decimoTerceiroCheckBox.Enabled = True
        Me.MostraGridCSV()
        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura da base de dados da Folha Suplementar!"
        lblModo.Text = "Folha Suplementar"
    End Sub

    ''' <summary>
    ''' Mode 13 keeps the payroll panel hidden but also assigns a new folhaSuplementarList, the same
    ''' list mode 12 uses. Switching between modes 12 and 13 therefore discards the other mode's
    ''' entries.
    ''' </summary>
    Private Sub remuneracaoElement_Click(sender As Object, e As EventArgs) Handles remuneracaoElement.Click
        If Modo <> 13 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0
        End If

        Modo = 13
        lblModo.Visible = True
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If
        Application.DoEvents()
        folhaSuplementarList = New List(Of FolhaSuplementar)
        Me.MostraGridCSV()
        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura da base de dados da Remuneração de Agentes Políticos!"
        lblModo.Text = "Remuneração de Agentes Políticos"
    End Sub

    ''' <summary>
    ''' Mode 14 starts a new, empty concessaoList on every click and keeps the payroll panel hidden.
    ''' </summary>
    Private Sub concessaoReajusteElement_Click(sender As Object, e As EventArgs) Handles concessaoReajusteElement.Click
        If Modo <> 14 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0
        End If

        Modo = 14
        lblModo.Visible = True
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If
        Application.DoEvents()

        concessaoList = New List(Of Concessao)
        Me.MostraGridCSV()
        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura da base de dados da Concessão de Reajuste de Agentes Políticos !"
        lblModo.Text = "Concessão de Reajuste de Agentes Políticos "
    End Sub

    ''' <summary>
    ''' Mode 15 returns to the mode 1 pattern, including disabling Gerar and Imprimir, and waits for
    ''' an admission CSV.
    ''' </summary>
    Private Sub AdmissaoEfetivosElement_Click(sender As Object, e As EventArgs) Handles AdmissaoEfetivosElement.Click
        If Modo <> 15 Then

            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0

        End If

        Modo = 15
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False
        lblModo.Visible = True
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        Me.MostraGridCSV()

        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV da Admissão!"
        lblModo.Text = "Admissão Efetivos"
    End Sub

    ''' <summary>
    ''' Mode 16 is identical to mode 15 apart from its number and caption, and shares its waiting
    ''' text.
    ''' </summary>
    Private Sub TemporarioComProcessoSeletivoElement_Click(sender As Object, e As EventArgs) Handles TemporarioComProcessoSeletivoElement.Click
        If Modo <> 16 Then


            CSVGridView.Columns.Clear()
            CSVGridControl.DataSource = Nothing
            CSVGridControl.RefreshDataSource()
            CSVGridView.RefreshData()
            BarraCarregamento.EditValue = 0

        End If

        Modo = 16
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False
        lblModo.Visible = True
        TxtModo1.Visible = False
        TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If


        Me.MostraGridCSV()
        Me.Habilita()
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV da Admissão!"
        lblModo.Text = "Contratação Temporários Com Processo Seletivo"
    End Sub

End Class
