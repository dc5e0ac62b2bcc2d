''' <summary>
''' Edits the AUDESP parameters (TbAudesp) of the company and firm in CadSis.
''' </summary>
Public Class AudespForm

    Private audespBusiness As New AudespBusiness

    Private Sub AudespForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Adds the CaminhoXSD column to older tables. False only means it is already there.
            audespBusiness.AlteraTableTbAudesp()

            cboGeraFirma.SelectedIndex = 0
            cboGeraFirmaVerba.SelectedIndex = 0

            ' GetLast shows a message when there is no row, so it is called only when one exists.
            If audespBusiness.VerificaTabelaTbAudesp() Then
                Dim audesp As Audesp = audespBusiness.GetLast()
                If audesp IsNot Nothing Then
                    txtCodigo.Text = audesp.Codigo
                    txtCadastroEntidade.Text = audesp.CadastroEntidade
                    txtNomeEntidade.Text = audesp.NomeEntidade
                    ' The combos list the values in order: type 1 to 3, and 0 (Não) / 1 (Sim).
                    cboTipoEntidade.SelectedIndex = audesp.TipoEntidade - 1
                    cboGeraFirma.SelectedIndex = audesp.GeraFirma
                    cboGeraFirmaVerba.SelectedIndex = audesp.GeraFirmaVerba
                    txtCaminhoXSD.Text = audesp.CaminhoXSD
                End If
            End If
        Catch ex As Exception
            MsgBox("Erro ao carregar os parâmetros do Audesp!", MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnSalvar_Click(sender As Object, e As EventArgs) Handles btnSalvar.Click
        Try
            Dim audesp As New Audesp
            audesp.Codigo = txtCodigo.Text
            audesp.CadastroEntidade = txtCadastroEntidade.Text
            audesp.NomeEntidade = txtNomeEntidade.Text
            audesp.TipoEntidade = cboTipoEntidade.SelectedIndex + 1
            audesp.GeraFirma = cboGeraFirma.SelectedIndex
            audesp.GeraFirmaVerba = cboGeraFirmaVerba.SelectedIndex
            audesp.CaminhoXSD = txtCaminhoXSD.Text

            ' VerificaDados counts the rows of the company and firm: none means a new row.
            Dim gravou As Boolean
            If audespBusiness.VerificaDados(audesp) = 0 Then
                gravou = audespBusiness.Insert(audesp)
            Else
                gravou = audespBusiness.Update(audesp)
            End If

            If gravou Then
                MsgBox("Parâmetros do Audesp gravados com sucesso!", MsgBoxStyle.Information)
                Me.Close()
            Else
                MsgBox("Erro ao gravar os parâmetros do Audesp!", MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            MsgBox("Erro ao gravar os parâmetros do Audesp!", MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

End Class
