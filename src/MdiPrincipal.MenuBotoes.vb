' Drives the main window's menu and toolbar. Each menu item for modes 17 to 31 stores its number
' in CadSis.Modo, resets the grid when the mode changes, and calls MostraGridCSV and Habilita,
' which pick the data source and checkboxes for that mode. CadSis.Modo, CadSis.SubModo and
' CadSis.SemCSV are the shared state the other handlers read. LerCSVButton_Click loads the mode's
' records into a form list and grid, and turns Gerar and Imprimir on after a read.
' GerarButton_Click then passes that list to the mode's XML generator, GravarButton_Click writes
' back the lists of modes 1 to 5, and Imprime prints the grid's records with the title and error
' tables the last read left in CadSis, so a mode must be chosen and read before generating or
' printing.
Partial Public Class MdiPrincipal
    Inherits System.Windows.Forms.Form

    'MENU - Contratação de Temporários Sem Processo Seletivo MODO = 17 
    Private Sub TemporarioSemProcessoSeletivoElement_Click(sender As Object, e As EventArgs) Handles TemporarioSemProcessoSeletivoElement.Click

        ' The grid is cleared only when coming from another mode, so choosing the same item again
        ' keeps the records already read. Clearing the columns drops the previous mode's layout,
        ' and the progress bar returns to zero.
        If CadSis.Modo <> 17 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' This is set before MostraGridCSV and Habilita because Habilita decides the data source
        ' from CadSis.Modo. LerCSVButton_Click, GerarButton_Click and Imprime branch on the same
        ' value.
        CadSis.Modo = 17
        ' Both buttons stay off until a read in LerCSVButton_Click enables them, so nothing is
        ' generated or printed from a list left by the previous mode.
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        ' The two tabs and their layout panel are used only by modes 3 and 5, so they are hidden
        ' here and PainelModo shows just the mode caption.
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        ' The payroll panel is hidden so the CSV grid and its counters fill the working area.
        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        ' The order matters. MostraGridCSV puts the main grid in front, then Habilita places mode
        ' 17 in its CSV branch, so SemCSV becomes False and the next read first asks for a file.
        MostraGridCSV()
        Habilita()

        ' The waiting message names the CSV this mode expects and stays until the mode or tab
        ' changes.
        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV da Admissão!"

        lblModo.Text = "Contratação Temporários Sem Processo Seletivo"
    End Sub
    'MENU - Concurso Público Efetivo MODO = 18
    Private Sub ConcursoPublicoEfetivoElement_Click(sender As Object, e As EventArgs) Handles ConcursoPublicoEfetivoElement.Click
        ' This is the same reset as the other menu items: only a change from a different mode
        ' empties the grid and zeroes the bar.
        If CadSis.Modo <> 18 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 18 has its own read branch with a ConcursoPublicoEfetivoBusiness reader and its own
        ' branch in GerarButton_Click.
        CadSis.Modo = 18
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        ' Mode 18 is 15 or higher, so Habilita treats it as a CSV mode and the read asks for a
        ' file.
        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV do Processo de Seleção!"

        lblModo.Text = "Concurso Público Efetivo"
    End Sub

    'MENU - Concurso Público Temporário MODO = 19
    Private Sub ConcursoPublicoTemporarioElement_Click(sender As Object, e As EventArgs) Handles ConcursoPublicoTemporarioElement.Click
        ' A switch from another mode leaves the grid, its columns and the progress bar empty
        ' before mode 19 is set.
        If CadSis.Modo <> 19 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 19 is read and generated through ConcursoPublicoTemporarioBusiness in the handlers
        ' below.
        CadSis.Modo = 19
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        ' Main grid first, then the data source for mode 19 from Habilita.
        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV do Processo de Seleção!"

        lblModo.Text = "Concurso Público Temporário"
    End Sub

    'MENU - Convocação MODO = 20
    Private Sub ConvocacaoElement_Click(sender As Object, e As EventArgs) Handles ConvocacaoElement.Click
        ' This empties the grid only when the previous mode was not 20.
        If CadSis.Modo <> 20 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Habilita puts mode 20 in its CSV branch, as every mode from 15 up.
        CadSis.Modo = 20
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        ' The main grid and its counters come to the front, replacing the history grid if a mode 3
        ' or 5 tab left it there.
        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV do Processo de Seleção!"

        lblModo.Text = "Convocação"
    End Sub

    'MENU - Lista Classificação MODO = 21
    Private Sub ListaClassificacaoElement_Click(sender As Object, e As EventArgs) Handles ListaClassificacaoElement.Click
        ' Choosing this item again while in mode 21 keeps the grid as it is.
        If CadSis.Modo <> 21 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 21 is stored for Habilita and for the read, print and generate handlers.
        CadSis.Modo = 21
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV do Processo de Seleção!"

        lblModo.Text = "Lista Classificação"
    End Sub

    'MENU - Prazo Prorrogação MODO = 22
    Private Sub PrazoProrrogacaoElement_Click(sender As Object, e As EventArgs) Handles PrazoProrrogacaoElement.Click
        ' The reset runs only on a real mode change.
        If CadSis.Modo <> 22 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 22 is stored before Habilita reads it.
        CadSis.Modo = 22
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV do Processo de Seleção!"

        lblModo.Text = "Prazo Prorrogação"
    End Sub

    'MENU - Processo Seletivo Simplificado MODO = 23
    Private Sub ProcessoSeletivoSimplificadoElement_Click(sender As Object, e As EventArgs) Handles ProcessoSeletivoSimplificadoElement.Click
        ' The previous mode's columns and rows are dropped only when coming from another mode.
        If CadSis.Modo <> 23 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 23 reads through ProcessoSeletivoSimplificadoBusiness and is one of the modes
        ' GerarButton_Click generates.
        CadSis.Modo = 23
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV do Processo de Seleção!"

        lblModo.Text = "Processo Seletivo Simplificado"
    End Sub

    'MENU - Aposentadoria MODO = 24
    Private Sub aposentadoriaElement_Click(sender As Object, e As EventArgs) Handles aposentadoriaElement.Click
        ' A change into mode 24 starts with an empty grid and the bar at zero.
        If CadSis.Modo <> 24 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 24 is stored first so Habilita chooses the CSV source.
        CadSis.Modo = 24
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        ' The four modes 24 to 27 share this waiting message.
        lblTexto.Text = "Aguardando a leitura do CSV da Aposentadoria!"

        lblModo.Text = "Aposentadoria"
    End Sub
    'MENU - Apostila Retificatória Aposentadoria MODO = 25
    Private Sub ApostilaRetificatoriaAposentadoriaElement_Click(sender As Object, e As EventArgs) Handles ApostilaRetificatoriaAposentadoriaElement.Click
        ' The grid is reset only when leaving another mode.
        If CadSis.Modo <> 25 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 25 is set before the grid and data source are chosen.
        CadSis.Modo = 25
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV da Aposentadoria!"

        lblModo.Text = "Apostila Retificatória Aposentadoria"
    End Sub

    'MENU - Apostila Retificatória Complemento Proventos Aposentadoria MODO = 26
    Private Sub ApostilaRetificatoriaComplementoProventosAposentadoriaElement_Click(sender As Object, e As EventArgs) Handles ApostilaRetificatoriaComplementoProventosAposentadoriaElement.Click
        ' This empties the grid only when the mode really changes.
        If CadSis.Modo <> 26 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 26 is stored for Habilita and the button handlers.
        CadSis.Modo = 26
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV da Aposentadoria!"

        lblModo.Text = "Apostila Retificatória Complemento Proventos Aposentadoria"
    End Sub

    'MENU - Complemento Proventos Aposentadoria MODO = 27
    Private Sub ComplementoProventosAposentadoriaElement_Click(sender As Object, e As EventArgs) Handles ComplementoProventosAposentadoriaElement.Click
        ' A repeated click in mode 27 keeps the records already shown.
        If CadSis.Modo <> 27 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 27 is set before MostraGridCSV and Habilita.
        CadSis.Modo = 27
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV da Aposentadoria!"

        lblModo.Text = "Complemento Proventos Aposentadoria"
    End Sub

    'MENU - Apostila Retificatória Complemento Proventos Pensão MODO = 28
    Private Sub ApostilaRetificatoriaComplementoProventosPensaoElement_Click(sender As Object, e As EventArgs) Handles ApostilaRetificatoriaComplementoProventosPensaoElement.Click
        ' The grid is cleared on entry from any other mode.
        If CadSis.Modo <> 28 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 28 is the first of the four modes, 28 to 31, that wait for the pension CSV.
        CadSis.Modo = 28
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV de Pensão!"

        lblModo.Text = "Apostila Retificatoria Complemento Proventos Pensao"
    End Sub
    'MENU - Apostila Retificatória Pensão MODO = 29
    Private Sub ApostilaRetificatoriaPensaoElement_Click(sender As Object, e As EventArgs) Handles ApostilaRetificatoriaPensaoElement.Click
        ' The reset is skipped when mode 29 is already active.
        If CadSis.Modo <> 29 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 29 is stored before Habilita reads it.
        CadSis.Modo = 29
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV de Pensão!"

        lblModo.Text = "Apostila Retificatoria Pensao"
    End Sub
    'MENU - Complemento Proventos Pensão MODO = 30
    Private Sub ComplementoProventosPensaoElement_Click(sender As Object, e As EventArgs) Handles ComplementoProventosPensaoElement.Click
        ' Only a change from another mode empties the grid.
        If CadSis.Modo <> 30 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 30 is set before the data source is chosen.
        CadSis.Modo = 30
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV de Pensão!"

        lblModo.Text = "Complemento Proventos Pensao"
    End Sub
    'MENU - Pensão MODO = 31
    Private Sub pensaoElement_Click(sender As Object, e As EventArgs) Handles pensaoElement.Click
        ' The grid and the bar are reset only when entering mode 31 from another mode.
        If CadSis.Modo <> 31 Then
            Me.CSVGridView.Columns.Clear()
            Me.CSVGridControl.DataSource = Nothing
            Me.CSVGridControl.RefreshDataSource()
            Me.CSVGridView.RefreshData()
            Me.BarraCarregamento.EditValue = 0
        End If

        ' Mode 31 is the last of the menu modes handled here, all of which take the CSV branch of
        ' Habilita.
        CadSis.Modo = 31
        GerarButton.Enabled = False
        ImprimirButton.Enabled = False

        Me.lblModo.Visible = True
        Me.TxtModo1.Visible = False
        Me.TxtModo2.Visible = False
        Me.modoTableLayoutPanel.Visible = False
        Me.PainelModo.Visible = True

        If folhaPainel.Visible = True Then
            folhaPainel.Visible = False
        End If

        MostraGridCSV()
        Habilita()

        lblTexto.Visible = True
        lblTexto.Text = "Aguardando a leitura do CSV de Pensão!"

        lblModo.Text = "Pensão"
    End Sub

    ''' <summary>
    ''' Sets the data source (CSV or database) and the grouping checkboxes from CadSis.Modo. Every
    ''' mode handler calls it after setting the mode. The CSV modes (1 to 5 and 15 to 31) hide both
    ''' checkboxes.
    ''' </summary>
    Public Sub Habilita()
        ' Modes 6 to 14 read from the database: CSV is switched off and the read button says "Ler
        ' Base de Dados". Every other mode goes to the CSV branch below.
        If CadSis.Modo = 6 Or CadSis.Modo = 7 Or CadSis.Modo = 8 Or CadSis.Modo = 9 Or CadSis.Modo = 10 _
            Or CadSis.Modo = 11 Or CadSis.Modo = 12 Or CadSis.Modo = 13 Or CadSis.Modo = 14 Then
            'nos modos 6, 7, 8, 9, 11 e 12 programação para ter o checkbox agruparFirmasCheckBox
            If CadSis.Modo = 6 Or CadSis.Modo = 7 Or CadSis.Modo = 8 Or CadSis.Modo = 9 Or CadSis.Modo = 11 _
                Or CadSis.Modo = 12 Then
                ' In these modes the user may group all firms; LerCSVButton_Click then drops the
                ' filter on codFirma.
                agruparFirmasCheckBox.Visible = True
                agruparMovimentoCheckBox.Visible = False
            End If
            'nos modos 1, 2, 3, 4, 5, 10, 13 e 14 programação para NÃO ter o checkbox agruparFirmasCheckBox
            If CadSis.Modo = 1 Or CadSis.Modo = 2 Or CadSis.Modo = 3 Or CadSis.Modo = 4 Or CadSis.Modo = 5 Or _
               CadSis.Modo = 10 Or CadSis.Modo = 13 Or CadSis.Modo = 14 Then
                ' Within this branch, modes 10, 13 and 14 end up with both boxes hidden.
                agruparFirmasCheckBox.Visible = False
                agruparMovimentoCheckBox.Visible = False
            End If

            'Apresenta CSV Off
            CSVButton.Appearance.Image = My.Resources.CSVOFF
            LerCSVButton.Text = "Ler Base de Dados"
            CSVButton.ToolTip = "CSV não disponível para este modo!"
            ' With SemCSV True, LerCSVButton_Click skips the file dialog and the bar's maximum.
            CadSis.SemCSV = True
        Else

            ' In this branch only modes 1 to 5 and 15 to 31 can match. Modes 10, 13 and 14 were
            ' handled above.
            If CadSis.Modo = 1 Or CadSis.Modo = 2 Or CadSis.Modo = 3 Or CadSis.Modo = 4 Or CadSis.Modo = 5 Or _
               CadSis.Modo = 10 Or CadSis.Modo = 13 Or CadSis.Modo = 14 Or CadSis.Modo >= 15 Then
                agruparFirmasCheckBox.Visible = False
                agruparMovimentoCheckBox.Visible = False

            End If
            'apresenta CSV ON
            CadSis.SemCSV = False
            ' SemCSV was just set to False for every CSV mode, so a CSVButton toggle made in an
            ' earlier mode does not carry over. The image, text and tooltip are set to match it.
            CSVButton.Appearance.Image = My.Resources.CSVON
            LerCSVButton.Text = "Ler CSV"
            CSVButton.ToolTip = "Clique se for a primeira vez que enviará o arquivo XML"
        End If
    End Sub

    ''' <summary>
    ''' The configuration form opens modally, and this window waits until it closes.
    ''' </summary>
    Private Sub ConfiguracaoButton_Click(sender As Object, e As EventArgs) Handles ConfiguracaoButton.Click
        Dim formulario As New AudespForm
        formulario.ShowDialog()

    End Sub

    ''' <summary>
    ''' In modes 6 and 9 a click changes nothing, so those always read from the database. In every
    ''' other mode it flips SemCSV, and the image, button text and tooltip follow the new value.
    ''' </summary>
    Private Sub CSVButton_Click(sender As Object, e As EventArgs) Handles CSVButton.Click
        'antes de alterar o status do CSVButton vade verificar se pode ou não altera-lo
        If CadSis.Modo <> 6 And CadSis.Modo <> 9 Then
            CadSis.SemCSV = Not CadSis.SemCSV
            If CadSis.SemCSV Then
                'Apresenta CSV Off
                CSVButton.Appearance.Image = My.Resources.CSVOFF
                LerCSVButton.Text = "Ler Base de Dados"
                CSVButton.ToolTip = "Clique se NÃO for a primeira vez que enviará o arquivo XML"
            Else
                'Apresenta CSV On
                CSVButton.Appearance.Image = My.Resources.CSVON
                LerCSVButton.Text = "Ler CSV"
                CSVButton.ToolTip = "Clique se for a primeira vez que enviará o arquivo XML"
            End If

            ' DoEvents lets the new image and text paint at once.
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' The About form opens modally through its default instance.
    ''' </summary>
    Private Sub SobreButton_Click(sender As Object, e As EventArgs) Handles SobreButton.Click
        About.ShowDialog()
    End Sub

    ''' <summary>
    ''' Closing the main form ends this window.
    ''' </summary>
    Private Sub SairButton_Click(sender As Object, e As EventArgs) Handles SairButton.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Brings the main grid in front of the history grid, with its own counters.
    ''' </summary>
    Public Sub MostraGridCSV()
        ' Bringing the control to the front of the stacking order is what hides the history grid,
        ' since both grids occupy the same area.
        CSVGridControl.BringToFront()
        lblInvalidos.Visible = True
        lblInconsistentes.Visible = True
        lblPendentes.Visible = True
        lblEnviados.Visible = True
        lblInvalidosHistorico.Visible = False
        lblInconsistentesHistorico.Visible = False
        lblPendentesHistorico.Visible = False
        lblEnviadoHistorico.Visible = False
    End Sub

    ''' <summary>
    ''' Brings the history grid of modes 3 and 5 in front of the main grid, with its own counters.
    ''' </summary>
    Public Sub MostraGridHistorico()
        ' This is the reverse swap: the history grid comes to the front and the main counters give
        ' way to the history counters.
        HistoricoGridControl.BringToFront()
        lblInvalidos.Visible = False
        lblInconsistentes.Visible = False
        lblPendentes.Visible = False
        lblEnviados.Visible = False
        ' Hidden while the form was sized, these keep their design-time place under Mono: each
        ' takes the place of its main counter.
        lblInvalidosHistorico.Location = lblInvalidos.Location
        lblInconsistentesHistorico.Location = lblInconsistentes.Location
        lblPendentesHistorico.Location = lblPendentes.Location
        lblEnviadoHistorico.Location = lblEnviados.Location
        lblInvalidosHistorico.Visible = True
        lblInconsistentesHistorico.Visible = True
        lblPendentesHistorico.Visible = True
        lblEnviadoHistorico.Visible = True
    End Sub

    ''' <summary>
    ''' First tab of modes 3 and 5 (Cargo, Lotação de Agente Público): SubModo 1 and the main grid.
    ''' </summary>
    Private Sub TxtModo1_Click(sender As Object, e As EventArgs) Handles TxtModo1.Click, Panel3.Click
        ' SubModo 1 makes LerCSVButton_Click, GravarButton_Click and Imprime use cargoList or
        ' lotacaoAgentePublicoList and the main grid. A click on Panel3 works the same as a click
        ' on the tab text.
        CadSis.SubModo = 1
        TxtModo1.Appearance.ForeColor = Color.White
        TxtModo2.Appearance.ForeColor = Color.LightGray
        ' The active tab gets the darker blue and the inactive one the lighter blue;
        ' TxtModo2_Click swaps them back.
        Panel3.BackColor = Color.FromArgb(85, 138, 227)
        panelHistorico.BackColor = Color.FromArgb(146, 192, 243)
        MostraGridCSV()
        ' Only modes 3 and 5 show these tabs, so any mode other than 3 gets the mode 5 message.
        If CadSis.Modo = 3 Then
            lblTexto.Text = "Aguardando a leitura do CSV de Quadro Pessoal!"
        Else
            lblTexto.Text = "Aguardando a leitura do CSV de Quadro Funcional!"
        End If
    End Sub

    ''' <summary>
    ''' Second tab of modes 3 and 5 (Histórico de Vagas, Histórico de Lotação): SubModo 2 and the
    ''' history grid.
    ''' </summary>
    Private Sub TxtModo2_Click(sender As Object, e As EventArgs) Handles TxtModo2.Click, panelHistorico.Click
        ' SubModo 2 selects historicoVagaList or historicoAgentePublicoList and the history grid
        ' in the read, write and print handlers.
        CadSis.SubModo = 2
        TxtModo1.Appearance.ForeColor = Color.LightGray
        TxtModo2.Appearance.ForeColor = Color.White
        ' These are the same two blues as in TxtModo1_Click, in the opposite places.
        Panel3.BackColor = Color.FromArgb(146, 192, 243)
        panelHistorico.BackColor = Color.FromArgb(85, 138, 227)
        MostraGridHistorico()
        If CadSis.Modo = 3 Then
            lblTexto.Text = "Aguardando a leitura do CSV de Histórico de Vagas!"
        Else
            lblTexto.Text = "Aguardando a leitura do CSV de Histórico de Lotação!"
        End If
    End Sub

    ''' <summary>
    ''' Reads the mode's records: the CSV chosen here (when the source is the CSV), then the
    ''' database, into the mode's list and grid.
    ''' </summary>
    Private Sub LerCSVButton_Click(sender As Object, e As EventArgs) Handles LerCSVButton.Click
        ' Only a CSV source needs a file. Cancelling the dialog exits before any reset, so the
        ' grid, lists and error tables of the last read stay as they were.
        If CadSis.SemCSV = False Then
            If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
            ' The bar's maximum is the file's line count, read once here with the system default
            ' encoding; for example, a file of 101 lines gives a maximum of 101.
            BarraCarregamento.Properties.Maximum = IO.File.ReadAllLines(OpenFileDialog1.FileName, System.Text.Encoding.Default).Length
        End If
        ' Every read starts from zero: the total, the bar, and new empty error and inconsistency
        ' tables. Imprime prints those tables later, so errors from an earlier read never mix with
        ' this one.
        BarraCarregamento.EditValue = 0
        CadSis.Total = 0
        CadSis.dtErro = New DataTable
        CadSis.dtInconsistentes = New DataTable
        pbLoading.Visible = True
        ' DoEvents paints the loading indicator before the read takes over the UI thread.
        Application.DoEvents()
        ' Each branch fills a form-level list that GravarButton_Click, GerarButton_Click or
        ' Imprime reads later. When a reader returns Nothing, the buttons stay as the menu left
        ' them.
        Select Case CadSis.Modo
            Case 1
                atoNormativoList = objPrincipal.AtoNormativo()
                If atoNormativoList IsNot Nothing Then ImprimirButton.Enabled = True
            Case 2
                agentePublicoList = objPrincipal.LerAgentePublico()
                If agentePublicoList IsNot Nothing Then ImprimirButton.Enabled = True
            Case 3
                ' The SubModo set by the tabs decides whether the main list or the history list is
                ' read.
                If CadSis.SubModo = 1 Then
                    cargoList = objPrincipal.Cargos()
                    If cargoList IsNot Nothing Then ImprimirButton.Enabled = True
                Else
                    historicoVagaList = objPrincipal.HistoricoVagas()
                    If historicoVagaList IsNot Nothing Then ImprimirButton.Enabled = True
                End If
            Case 4
                funcaoList = objPrincipal.Funcao()
                If funcaoList IsNot Nothing Then ImprimirButton.Enabled = True
            Case 5
                If CadSis.SubModo = 1 Then
                    lotacaoAgentePublicoList = objPrincipal.LerLotacaoAgentePublico()
                    If lotacaoAgentePublicoList IsNot Nothing Then
                        ' The first argument is the document title that Imprime later uses to pick
                        ' the report template; the other two are the column captions.
                        CadSis.AtualizaGrid(True, "Documento de Lotação de Agente Público", "Código", "Descrição")
                        ImprimirButton.Enabled = True
                    End If
                Else
                    historicoAgentePublicoList = objPrincipal.HistoricoAgentePublico()
                    If historicoAgentePublicoList IsNot Nothing Then ImprimirButton.Enabled = True
                End If
            Case 6
                ' When grouping is checked the filter is empty, so all firms are read; otherwise
                ' only the session firm is read. For example, CodFirma 12 gives " AND codFirma =
                ' 12 ". Mode 6 also receives the dialog itself.
                sql = If(agruparFirmasCheckBox.Checked, "", " AND codFirma = " & CadSis.CodFirma & " ")
                quadroPessoalList = objPrincipal.QuadroPessoal(OpenFileDialog1, sql, agruparFirmasCheckBox.Checked)
                If quadroPessoalList IsNot Nothing Then ImprimirButton.Enabled = True
            Case 7
                ' The reader splices the filter as it is, and A7 and A9 both have CODFIRMA.
                sql = If(agruparFirmasCheckBox.Checked, "", " AND A7.CODFIRMA = " & CadSis.CodFirma)
                ' LerBase takes the current list and returns the list to keep; ArrumaGrid runs
                ' only on a non-Nothing result.
                aposentadoList = New AposentadoPensionistaBusiness().LerBase(aposentadoList, sql)
                If aposentadoList IsNot Nothing Then
                    AposentadoPensionistaBusiness.ArrumaGrid(aposentadoList)
                    CadSis.AtualizaGrid(True, "Documento de Aposentados e Pensionistas", "CPF", "Nome")
                    GerarButton.Enabled = True
                    ImprimirButton.Enabled = True
                End If
            Case 9
                sql = If(agruparFirmasCheckBox.Checked, "", " AND codFirma = " & CadSis.CodFirma & " ")
                ' Mode 9 reads through VerificaFolhaOrdinaria with the same firm filter. Gerar
                ' stays off because GerarButton_Click has no branch for this mode.
                folhaOrdinariaList = VerificaFolhaOrdinaria(sql)
                If folhaOrdinariaList IsNot Nothing Then
                    FolhaOrdinariaBusiness.ArrumaGrid(folhaOrdinariaList)
                    CadSis.AtualizaGrid(True, "Documento de Folha Ordinária", "Código", "Nome")
                    GerarButton.Enabled = False
                    ImprimirButton.Enabled = True
                End If
            Case 10
                ' Agrupar por Movimento gives one row per movement of the month, otherwise one row
                ' for the session movement. The firm option is not shown here: the session firm.
                If agruparMovimentoCheckBox.Checked Then
                    resumoList = objPrincipal.RelatorioResumoFolhaOrdinaria()
                    ResumoFolhaOrdinariaBusiness.ArrumaGrid(resumoList)
                Else
                    sql = " AND codFirma = " & CadSis.CodFirma & " "
                    resumoFolhaOrdinariaList = objPrincipal.ResumoFolhaOrdinaria(sql)
                End If
                ' For mode 10, Imprime reads RelatorioResumoFolhaOrdinaria again instead of
                ' printing the grid's rows.
                CadSis.AtualizaGrid(True, "Resumo da Folha Ordinária", "Movimento", "FGTS")
                GerarButton.Enabled = False
                ImprimirButton.Enabled = True
            Case 11
                ' At least one of the three calculations must be ticked. Exit Select, not Exit
                ' Sub, is used so the loading indicator is still hidden at the end.
                If Not (calculoMensalCheckBox.Checked Or calculoRescisorioCheckBox.Checked Or decimoTerceiroCheckBox.Checked) Then
                    MsgBox("Selecione ao menos um cálculo!", MsgBoxStyle.Information)
                    Exit Select
                End If
                sql = If(agruparFirmasCheckBox.Checked, "", " AND codFirma = " & CadSis.CodFirma & " ")
                ' The three ticks are passed in the order mensal, décimo terceiro, rescisório,
                ' followed by the firm filter.
                pagamentoFolhaOrdinariaList = New PagamentoFolhaOrdinariaBusiness().LerBase(calculoMensalCheckBox.Checked, decimoTerceiroCheckBox.Checked, calculoRescisorioCheckBox.Checked, sql)
                If pagamentoFolhaOrdinariaList IsNot Nothing Then
                    PagamentoFolhaOrdinariaBusiness.ArrumaGrid(pagamentoFolhaOrdinariaList)
                    CadSis.AtualizaGrid(True, "Documento de Pagamento da Folha Ordinária", "Código", "Nome")
                    GerarButton.Enabled = True
                    ImprimirButton.Enabled = True
                End If
            Case 12
                ' The same calculation check guards mode 12 before VerificaFolhaSuplementar reads
                ' with the firm filter.
                If Not (calculoMensalCheckBox.Checked Or calculoRescisorioCheckBox.Checked Or decimoTerceiroCheckBox.Checked) Then
                    MsgBox("Selecione ao menos um cálculo!", MsgBoxStyle.Information)
                    Exit Select
                End If
                sql = If(agruparFirmasCheckBox.Checked, "", " AND codFirma = " & CadSis.CodFirma & " ")
                folhaSuplementarList = VerificaFolhaSuplementar(sql)
                If folhaSuplementarList IsNot Nothing Then
                    FolhaSuplementarBusiness.ArrumaGrid(folhaSuplementarList)
                    CadSis.AtualizaGrid(True, "Documento de Folha Suplementar", "Código", "Nome")
                    GerarButton.Enabled = True
                    ImprimirButton.Enabled = True
                End If
            Case 13
                ' Mode 13 reads without a firm filter, and Gerar stays off because
                ' GerarButton_Click has no branch for it.
                RemuneracaoGrid = VerificaRemuneracao()
                If RemuneracaoGrid IsNot Nothing Then
                    RemuneracaoAgentePoliticosBusiness.ArrumaGrid(RemuneracaoGrid)
                    CadSis.AtualizaGrid(True, "Documento de Remuneração de Agentes Políticos", "CPF", "Cargo")
                    GerarButton.Enabled = False
                    ImprimirButton.Enabled = True
                End If
            Case 14
                ' Mode 14 reads the whole base with no filter.
                concessaoList = New ConcessaoBusiness().LerBase()
                If concessaoList IsNot Nothing Then
                    ConcessaoBusiness.ArrumaGrid(concessaoList)
                    CadSis.AtualizaGrid(True, "Documento de Concessão de Reajuste de Agentes Políticos", "Cargo", "Índice")
                    GerarButton.Enabled = True
                    ImprimirButton.Enabled = True
                End If
            Case 15
                ' This pattern serves CSV modes 15, 17, 18, 19 and 23. The branch starts from an
                ' empty list: a CSV source replaces it through LerCSV, while a database source
                ' passes the empty list straight to LerBase. A Nothing result from either step
                ' ends the branch. ArrumaGrid runs before VerificaErro, so the grid shows a
                ' failing read too. Only when VerificaErro returns True is the list stored in the
                ' form field and are Gerar and Imprimir enabled; otherwise both stay as they were.
                Dim leitor As New AdmissaoEfetivosBusiness
                Dim lista As New List(Of AdmissaoEfetivos)
                If CadSis.SemCSV = False Then lista = leitor.LerCSV()
                If lista IsNot Nothing Then lista = leitor.LerBase(lista, "")
                If lista IsNot Nothing Then
                    AdmissaoEfetivosBusiness.ArrumaGrid(lista)
                    If leitor.VerificaErro(lista) Then
                        CadSis.AtualizaGrid(True, "Documento de Admissão de Efetivos", "CPF", "Nome")
                        admissaoEfetivosList = lista
                        GerarButton.Enabled = True
                        ImprimirButton.Enabled = True
                    End If
                End If
            Case 17
                ' This is the same CSV, then database, then check sequence as mode 15, storing
                ' into contTempSemProcSelList.
                Dim leitor As New ContTempSemProcSelBusiness
                Dim lista As New List(Of ContTempSemProcSel)
                If CadSis.SemCSV = False Then lista = leitor.LerCSV()
                If lista IsNot Nothing Then lista = leitor.LerBase(lista, "")
                If lista IsNot Nothing Then
                    ContTempSemProcSelBusiness.ArrumaGrid(lista)
                    If leitor.VerificaErro(lista) Then
                        CadSis.AtualizaGrid(True, "Documento de Contratação de Temporários sem Processo Seletivo", "CPF", "Nome")
                        contTempSemProcSelList = lista
                        GerarButton.Enabled = True
                        ImprimirButton.Enabled = True
                    End If
                End If
            Case 18
                ' This is the same sequence for mode 18; concursoPublicoEfetivoList changes only
                ' when VerificaErro accepts the list.
                Dim leitor As New ConcursoPublicoEfetivoBusiness
                Dim lista As New List(Of ConcursoPublicoEfetivo)
                If CadSis.SemCSV = False Then lista = leitor.LerCSV()
                If lista IsNot Nothing Then lista = leitor.LerBase(lista, "")
                If lista IsNot Nothing Then
                    ConcursoPublicoEfetivoBusiness.ArrumaGrid(lista)
                    If leitor.VerificaErro(lista) Then
                        CadSis.AtualizaGrid(True, "Documento de Concurso Público Efetivo", "CPF", "Nome")
                        concursoPublicoEfetivoList = lista
                        GerarButton.Enabled = True
                        ImprimirButton.Enabled = True
                    End If
                End If
            Case 19
                ' This is the same sequence for mode 19, storing into
                ' concursoPublicoTemporarioList.
                Dim leitor As New ConcursoPublicoTemporarioBusiness
                Dim lista As New List(Of ConcursoPublicoTemporario)
                If CadSis.SemCSV = False Then lista = leitor.LerCSV()
                If lista IsNot Nothing Then lista = leitor.LerBase(lista, "")
                If lista IsNot Nothing Then
                    ConcursoPublicoTemporarioBusiness.ArrumaGrid(lista)
                    If leitor.VerificaErro(lista) Then
                        CadSis.AtualizaGrid(True, "Documento de Concurso Público Temporário", "CPF", "Nome")
                        concursoPublicoTemporarioList = lista
                        GerarButton.Enabled = True
                        ImprimirButton.Enabled = True
                    End If
                End If
            Case 23
                Dim leitor As New ProcessoSeletivoSimplificadoBusiness
                Dim lista As New List(Of ProcessoSeletivoSimplificado)
                If CadSis.SemCSV = False Then lista = leitor.LerCSV()
                ' For mode 23, LerBase takes only the list, with no filter argument.
                If lista IsNot Nothing Then lista = leitor.LerBase(lista)
                If lista IsNot Nothing Then
                    ProcessoSeletivoSimplificadoBusiness.ArrumaGrid(lista)
                    If leitor.VerificaErro(lista) Then
                        CadSis.AtualizaGrid(True, "Documento de Processo Seletivo Simplificado", "Número / Ano", "Função")
                        processoSelSimpList = lista
                        GerarButton.Enabled = True
                        ImprimirButton.Enabled = True
                    End If
                End If
        End Select
        ' This line is reached after every branch, including the Exit Select of modes 11 and 12.
        pbLoading.Visible = False
    End Sub

    ''' <summary>
    ''' Importar: writes the inconsistent records of the list read into the payroll database.
    ''' </summary>
    Private Sub GravarButton_Click(sender As Object, e As EventArgs) Handles GravarButton.Click
        ' Only modes 1 to 5 write anything; in every other mode the click does nothing. Lists that
        ' are Nothing or empty are skipped, so a mode that was never read writes nothing.
        Select Case CadSis.Modo
            Case 1
                If atoNormativoList IsNot Nothing AndAlso atoNormativoList.Count > 0 Then objPrincipal.GravarAtoNormativo(atoNormativoList)
            Case 2
                If agentePublicoList IsNot Nothing AndAlso agentePublicoList.Count > 0 Then objPrincipal.GravarAgentePublico(agentePublicoList)
            Case 3
                ' SubModo decides which list of mode 3 or 5 is written, matching the tab that was
                ' read.
                If CadSis.SubModo = 1 Then
                    If cargoList IsNot Nothing AndAlso cargoList.Count > 0 Then objPrincipal.GravarCargos(cargoList)
                Else
                    If historicoVagaList IsNot Nothing AndAlso historicoVagaList.Count > 0 Then objPrincipal.GravarHistoricoVagas(historicoVagaList)
                End If
            Case 4
                If funcaoList IsNot Nothing AndAlso funcaoList.Count > 0 Then objPrincipal.GravarFuncao(funcaoList)
            Case 5
                If CadSis.SubModo = 1 Then
                    If lotacaoAgentePublicoList IsNot Nothing AndAlso lotacaoAgentePublicoList.Count > 0 Then objPrincipal.GravarLotacaoAgentePublico(lotacaoAgentePublicoList)
                Else
                    If historicoAgentePublicoList IsNot Nothing AndAlso historicoAgentePublicoList.Count > 0 Then objPrincipal.GravarHistoricoAgentePublico(historicoAgentePublicoList)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Gerar XML: the mode's generator with the list read.
    ''' </summary>
    Private Sub GerarButton_Click(sender As Object, e As EventArgs) Handles GerarButton.Click
        ' Gerar is enabled only by a read in modes 7, 11, 12, 14, 15, 17, 18, 19 and 23, the modes
        ' listed here, so each generator gets the list that read stored.
        Select Case CadSis.Modo
            Case 7
                AposentadoPensionistaBusiness.AposentadoPensionistaXML(aposentadoList)
            Case 11
                ' The payment date is passed as typed, as text, to modes 11 and 12.
                PagamentoFolhaOrdinariaBusiness.PagamentoFolhaOrdinariaXML(pagamentoFolhaOrdinariaList, dataPagamentoTextBox.Text)
            Case 12
                FolhaSuplementarBusiness.FolhaSuplementarXML(folhaSuplementarList, dataPagamentoTextBox.Text)
            Case 14
                ConcessaoBusiness.ConcessaoXML(concessaoList)
            Case 15
                AdmissaoEfetivosBusiness.AdmissaoEfetivosXML(admissaoEfetivosList)
            Case 17
                ContTempSemProcSelBusiness.ContratacaoTemporariosSemProcessoSeletivoXML(contTempSemProcSelList)
            Case 18
                ConcursoPublicoEfetivoBusiness.ConcursoPublicoEfetivoXML(concursoPublicoEfetivoList)
            Case 19
                ConcursoPublicoTemporarioBusiness.ConcursoPublicoTemporarioXML(concursoPublicoTemporarioList)
            Case 23
                ProcessoSeletivoSimplificadoBusiness.ProcessoSeletivoSimplificadoXML(processoSelSimpList)
        End Select
    End Sub

    ''' <summary>
    ''' Imprimir: the document of the last read, under the title CadSis.AtualizaGrid kept.
    ''' </summary>
    Private Sub ImprimirButton_Click(sender As Object, e As EventArgs) Handles ImprimirButton.Click
        ' False prints every record of the grid shown, together with the full error tables.
        Imprime(False)
    End Sub

    ''' <summary>
    ''' "Registros Pendentes": the same document with only the records waiting for the XML.
    ''' </summary>
    Private Sub lbcRegistrosPendentes_Click(sender As Object, e As EventArgs) Handles lbcRegistrosPendentes.Click
        ' True keeps only records whose Status is Pendente and passes the error tables without
        ' rows.
        Imprime(True)
    End Sub

    ''' <summary>
    ''' Shows the report of the firm with the title and captions of the last read, the records of
    ''' the grid shown with their status (in mode 10 the summary of each movement), and the errors
    ''' and inconsistencies of the last check. In mode 5, history tab, the functions without
    ''' lotação are reported first, in their own report.
    ''' </summary>
    Private Sub Imprime(somentePendentes As Boolean)
        ' This check applies only to the full print of mode 5's history tab: when
        ' VerificaInconsistencia returns True, the main report is not shown.
        If CadSis.Modo = 5 And CadSis.SubModo = 2 And Not somentePendentes Then
            If New HistoricoLotacaoBusiness().VerificaInconsistencia() Then Exit Sub
        End If
        ' The history tab of modes 3 and 5 prints the history grid; every other case prints the
        ' main grid.
        Dim grid As DevExpress.XtraGrid.GridControl = If((CadSis.Modo = 3 Or CadSis.Modo = 5) And CadSis.SubModo = 2, HistoricoGridControl, CSVGridControl)
        ' Mode 10 prints the movement summary read again at this moment, not the grid's data
        ' source.
        Dim lidos = If(CadSis.Modo = 10, objPrincipal.RelatorioResumoFolhaOrdinaria(), grid.DataSource)
        Dim registros As IList = Nothing
        If lidos IsNot Nothing Then
            ' A list of the same type as the one read, so the report gets the record's columns.
            registros = Activator.CreateInstance(lidos.GetType())
            ' Status is read late-bound on each item, so every record type printed needs a Status
            ' property. When somentePendentes is False, every item is copied.
            For Each item In lidos
                If Not somentePendentes OrElse item.Status = EnumHelper.Status.Pendente Then registros.Add(item)
            Next
        End If
        ' With no data source, or with every record filtered out, the user gets a message and no
        ' report.
        If registros Is Nothing OrElse registros.Count = 0 Then
            MsgBox(If(somentePendentes, "Não há registros pendentes para imprimir!", "Não há registros para imprimir!"), MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim report As New Stimulsoft.Report.StiReport
        ' The template is chosen by the stored title; for example, after a mode 7 read it is
        ' Documento de Aposentados e Pensionistas.mrt in the relatorios folder under the startup
        ' path.
        report.Load(Application.StartupPath & "\relatorios\" & CadSis.Titulo & ".mrt")
        ' Clearing the template's own database definitions leaves the data registered below as its
        ' only source.
        report.Dictionary.Databases.Clear()
        report.RegData("Firma", New FirmaBusiness().GetFirma)
        ' The title and the two captions are passed as one anonymous object under the name
        ' Documento.
        report.RegData("Documento", New With {.Titulo = CadSis.Titulo, .Coluna1 = CadSis.Coluna1, .Coluna2 = CadSis.Coluna2})
        report.RegData("Registros", registros)
        ' Clone copies the columns without the rows, so a pending-only print keeps the error
        ' sections but leaves them empty.
        report.RegData("erros", If(somentePendentes, CadSis.dtErro.Clone(), CadSis.dtErro))
        report.RegData("inconsistentes", If(somentePendentes, CadSis.dtInconsistentes.Clone(), CadSis.dtInconsistentes))
        ' The report is compiled with the registered data before it is shown.
        report.Compile()
        report.Show()
    End Sub


End Class
