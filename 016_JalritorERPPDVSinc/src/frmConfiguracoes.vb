Option Compare Text

Imports Jalritor.ERP.PDVSinc.Entidades
Imports Jalritor.Util
Imports Jalritor.Util.Forms
Imports Jalritor.Util.Forms.ComboBoxHelper


''' <summary>
''' Settings window in which the type combo decides which panels are shown, which fields are
''' required, and which config fields are read and written. Only the stored type's values are loaded
''' on open. Saving merges the chosen type's fields into the values read from the file.
''' </summary>
Public Class frmConfiguracoes

    ''' <summary>
    ''' Used for ValidaHora, RetornaZero and SalvaConfiguracao.
    ''' </summary>
    Private modi As New MOD_Modulo()
    ''' <summary>
    ''' Holds the latest validation message; every check in BtnOK_Click reuses it.
    ''' </summary>
    Private mensagem As String

    ''' <summary>
    ''' Sizing and layout run only after CarregaConfiguracoes returns. Both the width test and
    ''' MostraIntegracao read cmbTipoSincronizador, which has no selection until the stored type has
    ''' been assigned to it.
    ''' </summary>
    Private Sub frmConfiguracoes_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Binds the type combo, selects the stored type and fills that type's controls. Every step
        ' after this relies on the combo already holding a selection.
        CarregaConfiguracoes()

        ' This is the default width for every type except the wide e-commerce layout.
        ' MostraIntegracao, called below, applies the same 550-or-700 choice itself, so the final
        ' width comes from it.
        Me.Width = 550

        ' SelectedValue is typed Object, so this comparison with an enum member is resolved at run
        ' time. It is true only when the stored type is the e-commerce one.
        If cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.ECommerces Then
            Me.Width = 700
        End If

        ' SelectedIndexChanged fires only when the selection actually changes. If the stored type
        ' is already the selected item, nothing fires, so this explicit call makes sure the layout
        ' always matches the stored type.
        MostraIntegracao()

    End Sub

    ''' <summary>
    ''' Reads the final Width and Height, which is why it is called at the end of MostraIntegracao,
    ''' after the panel heights have been summed. The window is placed on the primary screen
    ''' whichever monitor it opened on.
    ''' </summary>
    Private Sub AtualizaLocalizacaoFormulario()

        ' Centres on the primary screen's working area. The division gives a Double, and passing
        ' it to Point converts it implicitly to Integer, with rounding. Example: a 1920-wide area
        ' and a 550-wide form give (1920 - 550) / 2 = 685.
        Me.Location = New Point((Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2, (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2)

    End Sub

    ''' <summary>
    ''' Checks only the fields the selected type uses, stops at the first failure with a single
    ''' message, and saves only when every check passes. A type with no branch here goes straight to
    ''' saving. The per-type checks compare Text with "" without trimming, so a value of only spaces
    ''' passes them; the SQL and web-service helpers trim first.
    ''' </summary>
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' VB reads this as (SelectedValue = Integracao_Neogrid) = True, which is the same test as
        ' the comparison alone.
        If cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Integracao_Neogrid = True Then

            ' An empty schedule is allowed; only a non-empty one is validated.
            If ucConfiguracoesNeogrid.Instance.txtHorarioSalvarNeoGrid.Text <> "" Then

                ' The result goes into the shared mensagem field and replaces whatever the
                ' previous check left there. The field is read only right after each assignment,
                ' so no earlier value leaks into a later test.
                mensagem = modi.ValidaHora(ucConfiguracoesNeogrid.Instance.txtHorarioSalvarNeoGrid.Text)

                ' ValidaHora reports failure through its returned text. Any message containing
                ' "Erro", in any letter case, blocks saving.
                If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then

                    ' Shows ValidaHora's own text unchanged, so the wording of a bad-schedule
                    ' message comes from that helper and not from this form.
                    MsgBox(mensagem)

                    ' Leaving here skips GravarConfiguracoes at the end of the handler. Nothing is
                    ' written, and the window stays open so the user can correct the field and
                    ' click again.
                    Exit Sub

                End If

            End If

            ' Neogrid requires the SQL fields but not the web-service URLs, whose panel is hidden
            ' for this type.
            mensagem = VerificaCamposConfiguracaoSQL()

            ' Any non-empty return is the message for the first missing SQL field. String.Empty is
            ' the only value that means all four are filled.
            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Vendas_PDV = True Then

            ' The SQL fields are checked before the URLs. When both groups have gaps, the user
            ' first sees only the SQL message and gets the URL message on a later click.
            mensagem = VerificaCamposConfiguracaoSQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

            ' This type requires the SQL fields and both web-service URLs, matching the two panels
            ' MostraIntegracao shows for it.
            mensagem = VerificaCamposConfiguracaoWSPDVDSISQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Pedidos_Qion = True Then

            ' Runs the same two checks, in the same order, as the branch above. Both types also
            ' load and save the same six fields.
            mensagem = VerificaCamposConfiguracaoSQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

            mensagem = VerificaCamposConfiguracaoWSPDVDSISQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Accera = True Then

            ' Five fields are required here, checked in the order URL, token, company codes,
            ' head-office company code, supplier codes. GravarConfiguracoes also saves a directory
            ' box for this type, but it is not required.
            If ucConfiguracoesAccera.Instance.txtUrlSistemaAccera.Text = "" Then

                MsgBox("É obrigatório informar a Url do Sistema. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesAccera.Instance.txtTokenApiAccera.Text = "" Then

                MsgBox("É obrigatório informar Token da Api. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesAccera.Instance.txtCodEmpresasAccera.Text = "" Then

                MsgBox("É obrigatório informar os códigos das empresas. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesAccera.Instance.txtCodEmpresasMatrizAccera.Text = "" Then

                MsgBox("É obrigatório informar código da empresa matriz. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesAccera.Instance.txtCodFornecedoresAccera.Text = "" Then

                MsgBox("É obrigatório informar os códigos dos fornecedores. Verifique!")

                Exit Sub

            End If

            ' The optional schedule is checked only after all five required fields are filled, so
            ' an invalid time is reported last. An empty schedule passes.
            If ucConfiguracoesAccera.Instance.txtHorarioSalvarAccera.Text <> "" Then

                mensagem = modi.ValidaHora(ucConfiguracoesAccera.Instance.txtHorarioSalvarAccera.Text)

                If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then

                    MsgBox(mensagem)

                    Exit Sub

                End If

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Loreal_Accera = True Then

            ' In this branch the optional schedule is checked first and the SQL fields second. A
            ' bad time is therefore reported even while the SQL panel is still empty.
            If ucConfiguracoesLorealAccera.Instance.txtHorarioSalvarLorealAccera.Text <> "" Then

                mensagem = modi.ValidaHora(ucConfiguracoesLorealAccera.Instance.txtHorarioSalvarLorealAccera.Text)

                If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then

                    MsgBox(mensagem)

                    Exit Sub

                End If

            End If

            ' The directory, company and supplier codes this type saves are not required. Only the
            ' schedule format and the four SQL fields can block saving.
            mensagem = VerificaCamposConfiguracaoSQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Syngenta = True Then

            ' Applies the same two checks, in the same order, as the branch above: the schedule
            ' format if it is filled, then the SQL fields.
            If ucConfiguracoesSyngenta.Instance.txtHorarioSalvarSyngenta.Text <> "" Then

                mensagem = modi.ValidaHora(ucConfiguracoesSyngenta.Instance.txtHorarioSalvarSyngenta.Text)

                If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then

                    MsgBox(mensagem)

                    Exit Sub

                End If

            End If

            ' As in the branch above, the directory and code boxes of this type are saved without
            ' any check.
            mensagem = VerificaCamposConfiguracaoSQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Red_Bull = True Then

            ' Same rule set again: an optional schedule validated by ValidaHora, followed by the
            ' four SQL fields.
            If ucConfiguracoesRedBull.Instance.txtHorarioSalvarRedBull.Text <> "" Then

                mensagem = modi.ValidaHora(ucConfiguracoesRedBull.Instance.txtHorarioSalvarRedBull.Text)

                If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then

                    MsgBox(mensagem)

                    Exit Sub

                End If

            End If

            mensagem = VerificaCamposConfiguracaoSQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.DOW = True Then

            ' Same rules as the branches above. The extra client-code box that this type loads and
            ' saves has no check either.
            If ucConfiguracoesDow.Instance.txtHorarioSalvarDow.Text <> "" Then

                mensagem = modi.ValidaHora(ucConfiguracoesDow.Instance.txtHorarioSalvarDow.Text)

                If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then

                    MsgBox(mensagem)

                    Exit Sub

                End If

            End If

            mensagem = VerificaCamposConfiguracaoSQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Integracao_Campari = True Then

            ' Same rules again. The supplier abbreviation box saved for this type is not required.
            If ucConfiguracoesCampari.Instance.txtHorarioSalvarCampari.Text <> "" Then

                mensagem = modi.ValidaHora(ucConfiguracoesCampari.Instance.txtHorarioSalvarCampari.Text)

                If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then

                    MsgBox(mensagem)

                    Exit Sub

                End If

            End If

            mensagem = VerificaCamposConfiguracaoSQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.DJPDV = True Then

            ' Eight fields are checked one by one before the URLs. The pre-sale status and
            ' card-brand code boxes are loaded and saved for this type but are never required.
            If ucConfiguracoesDJPDV.Instance.txtBancoCaixaDJPDV.Text = "" Then

                MsgBox("É obrigatório informar Banco/Caixa Vendas a Vista. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesDJPDV.Instance.txtCodEmpresasDJPDV.Text = "" Then

                MsgBox("É obrigatório informar Cód. Empresa. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesDJPDV.Instance.txtCodNaturezaOperacaoDJPDV.Text = "" Then

                MsgBox("É obrigatório informar Cód. Natureza Operação. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesDJPDV.Instance.txtCodTabelaPrecosDJPDV.Text = "" Then

                MsgBox("É obrigatório informar Cód. Tabela Preço. Verifique!")

                Exit Sub

            End If

            ' Only emptiness is tested. The interval text is saved as typed, with no numeric or
            ' range check, unlike the interval boxes of the types further down.
            If ucConfiguracoesDJPDV.Instance.txtTempoSincronizacaoDJPDV.Text = "" Then

                MsgBox("É obrigatório informar Tempo de Sincronização. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesDJPDV.Instance.txtDiretorioGravacaoDJPDV.Text = "" Then

                MsgBox("É obrigatório informar o Diretório Salvar. Verifique!")

                Exit Sub

            End If

            ' Both directories must be filled. Nothing here checks that either path exists.
            If ucConfiguracoesDJPDV.Instance.txtDiretorioLeituraDJPDV.Text = "" Then

                MsgBox("É obrigatório informar o Diretório Leitura. Verifique!")

                Exit Sub

            End If

            ' A code of "0" is refused as well as an empty one.
            If ucConfiguracoesDJPDV.Instance.txtCodUsusarioDJPDV.Text = "" Or ucConfiguracoesDJPDV.Instance.txtCodUsusarioDJPDV.Text = "0" Then

                MsgBox("É obrigatório informar o Código do Usuário. Verifique!")

                Exit Sub

            End If

            ' DJPDV checks the web-service URLs but not SQL, whose panel is hidden for this type.
            mensagem = VerificaCamposConfiguracaoWSPDVDSISQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Importacao_PreVendas = True Then

            ' Five fields are required, then the two URLs. This type stores its values in several
            ' of the same config fields as the branch above, so saving it overwrites those.
            If ucConfiguracoesImpPreVenda.Instance.txtCodEmpresasImpPreVenda.Text = "" Then

                MsgBox("É obrigatório informar Cód. Empresa. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesImpPreVenda.Instance.txtCodTabelaPrecoImpPreVenda.Text = "" Then

                MsgBox("É obrigatório informar Cód. Tabela Preço. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesImpPreVenda.Instance.txtCodStatusPreVendaImpPreVenda.Text = "" Then

                MsgBox("É obrigatório informar um Cód. de Status da Pré-Venda. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesImpPreVenda.Instance.txtDiretorioLeituraImpPreVenda.Text = "" Then

                MsgBox("É obrigatório informar o Diretório Leitura. Verifique!")

                Exit Sub

            End If

            ' Unlike the branch above, a user code of "0" is accepted here; only an empty box is
            ' refused.
            If ucConfiguracoesImpPreVenda.Instance.txtCodUsuarioImpPreVenda.Text = "" Then

                MsgBox("É obrigatório informar um Cód. de Usuário. Verifique!")

                Exit Sub

            End If

            mensagem = VerificaCamposConfiguracaoWSPDVDSISQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Importacao_ItensPreVenda = True Then

            ' Only the price table and the user code are required for this type, followed by the
            ' two URLs.
            If ucConfiguracoesImpItensPreVenda.Instance.txtCodTabelaPrecoImpItensPreVenda.Text = "" Then

                MsgBox("É obrigatório informar Cód. Tabela Preço. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesImpItensPreVenda.Instance.txtCodUsuarioImpItensPreVenda.Text = "" Then

                MsgBox("É obrigatório informar um Cód. de Usuário. Verifique!")

                Exit Sub

            End If

            mensagem = VerificaCamposConfiguracaoWSPDVDSISQL()

            If mensagem <> String.Empty Then

                MsgBox(mensagem)

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.SigiAuryn = True Then

            ' Passes as soon as all three Sigi fields are filled. If any Sigi field is empty, the
            ' Auryn URL, token and a positive interval are all required instead.
            If ucConfiguracoesSigiAuryn.Instance.txtUrlSistemaSigi.Text = "" Or
                ucConfiguracoesSigiAuryn.Instance.txtTokenApiSigi.Text = "" Or
                ucConfiguracoesSigiAuryn.Instance.txtDiretorioSigi.Text = "" Then

                ' This path is reached when at least one box of the first group is blank. The
                ' messages do not say which group they refer to, so the URL and token texts read
                ' the same as in the other types.
                If ucConfiguracoesSigiAuryn.Instance.txtUrlSistemaAuryn.Text = "" Then

                    MsgBox("É obrigatório informar a Url do Sistema. Verifique!")

                    Exit Sub

                End If

                If ucConfiguracoesSigiAuryn.Instance.txtTokenApiAuryn.Text = "" Then

                    MsgBox("É obrigatório informar Token da Api. Verifique!")

                    Exit Sub

                End If

                ' A blank box gets its own message here. The numeric check below then handles
                ' boxes that are filled.
                If ucConfiguracoesSigiAuryn.Instance.txtIntervaloMinutosAuryn.Text = "" Then

                    MsgBox("É obrigatório informar um intervalo em minutos. Verifique!")

                    Exit Sub

                End If

                ' The blank case is caught just above; this rejects any value RetornaZero returns
                ' as zero or less.
                If modi.RetornaZero(ucConfiguracoesSigiAuryn.Instance.txtIntervaloMinutosAuryn.Text) <= 0 Then

                    MsgBox("O valor para o intervalo em minutos não pode ser zero. Verifique!")

                    Exit Sub

                End If

            ElseIf ucConfiguracoesSigiAuryn.Instance.txtUrlSistemaAuryn.Text = "" Or
                ucConfiguracoesSigiAuryn.Instance.txtTokenApiAuryn.Text = "" Or
                ucConfiguracoesSigiAuryn.Instance.txtIntervaloMinutosAuryn.Text = "" Then

                If ucConfiguracoesSigiAuryn.Instance.txtUrlSistemaSigi.Text = "" Then

                    MsgBox("É obrigatório informar a Url do Sistema. Verifique!")

                    Exit Sub

                End If

                If ucConfiguracoesSigiAuryn.Instance.txtTokenApiSigi.Text = "" Then

                    MsgBox("É obrigatório informar Token da Api. Verifique!")

                    Exit Sub

                End If

                If ucConfiguracoesSigiAuryn.Instance.txtDiretorioSigi.Text = "" Then

                    MsgBox("É obrigatório informar o Diretório dos Arquivos. Verifique!")

                    Exit Sub

                End If

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.ECommerces = True Then

            ' Requires the URL, the token, at least one grid row and an interval of at least 10
            ' minutes, checked in that order.
            If ucConfiguracoesECommerces.Instance.txtUrlSistemaECommerces.Text = "" Then

                MsgBox("É obrigatório informar a Url do Sistema. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesECommerces.Instance.txtTokenApiECommerces.Text = "" Then

                MsgBox("É obrigatório informar Token da Api. Verifique!")

                Exit Sub

            End If

            ' At least one grid row is required before saving.
            If ucConfiguracoesECommerces.Instance.dgwECommerces.Rows.Count = 0 Then

                MsgBox("É obrigatório informar pelo menos uma configuração de E-Commerce. Verifique!")

                Exit Sub

            End If


            ' A blank interval is refused with its own message before the numeric minimum below is
            ' tested.
            If ucConfiguracoesECommerces.Instance.txtIntervaloMinutos.Text = "" Then

                MsgBox("É obrigatório informar um intervalo em minutos. Verifique!")

                Exit Sub

            End If

            ' Anything below 10 minutes is refused; 10 itself is accepted.
            If modi.RetornaZero(ucConfiguracoesECommerces.Instance.txtIntervaloMinutos.Text) < 10 Then

                MsgBox("O valor mínimo permitido para o intervalo em minutos é 10. Verifique!")

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.TELTENIX = True Then

            ' Only the directory is required for this type. The SQL fields shown for it are saved
            ' without a check.
            If ucConfiguracoesTELTENIX.Instance.txtDiretorioSalvarTELTENIX.Text = "" Then

                MsgBox("É obrigatório informar o Diretório onde os arquivos serão salvos. Verifique!")

                Exit Sub

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Uniagro = True Then

            ' Five fields are required, in the order URL, token, directory, company codes,
            ' supplier codes. The optional schedule is checked last, as in the other API-based
            ' branch that has one.
            If ucConfiguracoesUniagro.Instance.txtUrlSistemaUniagro.Text = "" Then

                MsgBox("É obrigatório informar a Url do Sistema. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesUniagro.Instance.txtTokenApiUniagro.Text = "" Then

                MsgBox("É obrigatório informar Token da Api. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesUniagro.Instance.txtDiretorioSalvarUniagro.Text = "" Then

                MsgBox("É obrigatório informar o Diretório onde os arquivos serão salvos. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesUniagro.Instance.txtCodEmpresasUniagro.Text = "" Then

                MsgBox("É obrigatório informar os códigos das empresas. Verifique!")

                Exit Sub

            End If

            If ucConfiguracoesUniagro.Instance.txtCodFornecedoresUniagro.Text = "" Then

                MsgBox("É obrigatório informar os códigos dos fornecedores. Verifique!")

                Exit Sub

            End If

            ' An empty schedule is accepted; a filled one must pass ValidaHora.
            If ucConfiguracoesUniagro.Instance.txtHorarioSalvarUniagro.Text <> "" Then

                mensagem = modi.ValidaHora(ucConfiguracoesUniagro.Instance.txtHorarioSalvarUniagro.Text)

                If InStr(mensagem, "Erro", CompareMethod.Text) > 0 Then

                    MsgBox(mensagem)

                    Exit Sub

                End If

            End If


        End If


        ' Reached only when every check for the selected type has passed.
        GravarConfiguracoes()

    End Sub

    ''' <summary>
    ''' Closes without writing anything. Settings are written only by GravarConfiguracoes, so any
    ''' edits made in the panels are dropped.
    ''' </summary>
    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click

        Me.Close()

    End Sub


    ''' <summary>
    ''' Returns the message for the first missing field, checked in the order database, server,
    ''' password, user. Returns String.Empty when all are filled. Trim makes a value of only spaces
    ''' count as missing.
    ''' </summary>
    Private Function VerificaCamposConfiguracaoSQL() As String

        ' The fields are checked in a fixed order and the method returns at the first gap, so only
        ' one message is produced per click. Example: with both database and server empty, only
        ' the database message comes back.
        If txtBancoSQL.Text.Trim() = String.Empty Then

            Return "É obrigatório informar o Banco. Verifique!"

        ElseIf txtServidorSQL.Text.Trim() = String.Empty Then

            Return "É obrigatório informar o Servidor. Verifique!"

        ElseIf txtSenhaSQL.Text.Trim() = String.Empty Then

            Return "É obrigatório informar a Senha. Verifique!"

        ElseIf txtUsuarioSQL.Text.Trim() = String.Empty Then

            Return "É obrigatório informar o Usuário. Verifique!"

        End If

        ' The empty string is the success signal. BtnOK_Click tests for it with <> String.Empty
        ' after each call.
        Return String.Empty

    End Function

    ''' <summary>
    ''' Same contract as VerificaCamposConfiguracaoSQL, applied to the two web-service URLs in
    ''' order.
    ''' </summary>
    Private Function VerificaCamposConfiguracaoWSPDVDSISQL() As String

        ' Follows the same first-gap rule. With both URLs blank, only the first message is
        ' returned, and the second appears on the next click once the first is filled.
        If txtUrlWebServicePDV.Text.Trim() = String.Empty Then

            Return "É obrigatório informar a Url Web Service PDV. Verifique!"

        ElseIf txtUrlWebServicePDVDSi.Text.Trim() = String.Empty Then

            Return "É obrigatório informar a Url Web Service PDV EvraLix Verifique!"

        End If

        ' An empty result means both URL boxes hold at least one non-space character.
        Return String.Empty

    End Function

    ''' <summary>
    ''' Reads the settings file and fills only the controls of the stored type. Controls of the
    ''' other types keep whatever they already held until that type is saved.
    ''' </summary>
    Private Sub CarregaConfiguracoes()
        ' A new object is created on each load and filled from the settings file below. It is
        ' local to this method, so GravarConfiguracoes reads the file again rather than reusing
        ' it.
        Dim config As New Configuracoes()

        ' After this call, config is treated as the stored settings. GravarConfiguracoes reads the
        ' same path again before writing.
        Serializacao(Of Configuracoes).Deserialize(config, Enumerados.pathArquivo.Configuracao)

        ' The combo must be bound before SelectedValue is assigned, otherwise there is no item to
        ' select.
        MontaCombo(Of ComboboxItem)(cmbTipoSincronizador, MontaListaEnumeradosTipoSincronizador(), False, "Value", "Text")
        ' Assigning SelectedValue can raise SelectedIndexChanged, which calls MostraIntegracao and
        ' docks the stored type's control before its fields are filled below. The items hold the
        ' enum values, so the stored integer is looked up as the enum.
        cmbTipoSincronizador.SelectedValue = CType(config.TipoSincronizador, Enumerados.TipoSincronizador)

        ' These branches compare the stored type with the Enumerados names, as the rest of the form
        ' does. A stored value with no branch here loads only the type selection.
        If config.TipoSincronizador = Enumerados.TipoSincronizador.Integracao_Neogrid Then
            ' Each branch copies the fields that its type writes in GravarConfiguracoes. The two
            ' methods must list the same fields, or a value will not survive a load-and-save round
            ' trip.
            ucConfiguracoesNeogrid.Instance.txtDiretorioSalvarNeoGrid.Text = config.Diretorio
            ucConfiguracoesNeogrid.Instance.txtCodEmpresasNeoGrid.Text = config.CodEmpresas
            ucConfiguracoesNeogrid.Instance.txtCodFornecedoresNeoGrid.Text = config.CodFornecedores
            ucConfiguracoesNeogrid.Instance.txtCodTabelaPrecoNeoGrid.Text = config.CodTabelaPrecos
            ucConfiguracoesNeogrid.Instance.txtHorarioSalvarNeoGrid.Text = config.HorarioSalvar

            ' The SQL boxes belong to the form itself, not to a type's user control, so the same
            ' four boxes serve every type that shows the SQL panel.
            txtBancoSQL.Text = config.BancoSQL
            txtServidorSQL.Text = config.ServidorSQL
            txtUsuarioSQL.Text = config.UserSQL
            txtSenhaSQL.Text = config.SenhaSQL

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Accera Then
            ' Fills the user control through its Instance property. That same Instance is what
            ' MostraIntegracao adds to pnlConfiguracao and what GravarConfiguracoes reads back.
            ucConfiguracoesAccera.Instance.txtUrlSistemaAccera.Text = config.UrlSistema
            ucConfiguracoesAccera.Instance.txtTokenApiAccera.Text = config.TokenApi
            ucConfiguracoesAccera.Instance.txtDiretorioSalvarAccera.Text = config.Diretorio
            ucConfiguracoesAccera.Instance.txtCodEmpresasAccera.Text = config.CodEmpresas
            ucConfiguracoesAccera.Instance.txtCodFornecedoresAccera.Text = config.CodFornecedores
            ucConfiguracoesAccera.Instance.txtCodEmpresasMatrizAccera.Text = config.CodEmpresasMatriz
            ucConfiguracoesAccera.Instance.txtHorarioSalvarAccera.Text = config.HorarioSalvar
            ' The only checkbox among the loaded values. It maps straight from
            ' config.NaoEnviarPedidos and back again on save.
            ucConfiguracoesAccera.Instance.chkNaoEnviarPedidosAccera.Checked = config.NaoEnviarPedidos

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Vendas_PDV Then
            ' This type has no user control of its own; all six of its values live in the form's
            ' SQL and web-service boxes.
            txtBancoSQL.Text = config.BancoSQL
            txtServidorSQL.Text = config.ServidorSQL
            txtUsuarioSQL.Text = config.UserSQL
            txtSenhaSQL.Text = config.SenhaSQL
            txtUrlWebServicePDV.Text = config.UrlWebServiceSQL
            txtUrlWebServicePDVDSi.Text = config.UrlWebServiceEvraLixPDVSQL

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Pedidos_Qion Then

            ' Loads exactly the same six fields as the branch above, into the same form-level
            ' boxes.
            txtBancoSQL.Text = config.BancoSQL
            txtServidorSQL.Text = config.ServidorSQL
            txtUsuarioSQL.Text = config.UserSQL
            txtSenhaSQL.Text = config.SenhaSQL
            txtUrlWebServicePDV.Text = config.UrlWebServiceSQL
            txtUrlWebServicePDVDSi.Text = config.UrlWebServiceEvraLixPDVSQL

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Loreal_Accera Then

            ' Uses the four-field pattern of directory, company codes, supplier codes and
            ' schedule, plus the shared SQL boxes. The branches below repeat this pattern.
            ucConfiguracoesLorealAccera.Instance.txtDiretorioSalvarLorealAccera.Text = config.Diretorio
            ucConfiguracoesLorealAccera.Instance.txtCodEmpresasLorealAccera.Text = config.CodEmpresas
            ucConfiguracoesLorealAccera.Instance.txtCodFornecedoresLorealAccera.Text = config.CodFornecedores
            ucConfiguracoesLorealAccera.Instance.txtHorarioSalvarLorealAccera.Text = config.HorarioSalvar

            txtBancoSQL.Text = config.BancoSQL
            txtServidorSQL.Text = config.ServidorSQL
            txtUsuarioSQL.Text = config.UserSQL
            txtSenhaSQL.Text = config.SenhaSQL

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Syngenta Then

            ucConfiguracoesSyngenta.Instance.txtDiretorioSalvarSyngenta.Text = config.Diretorio
            ucConfiguracoesSyngenta.Instance.txtCodEmpresasSyngenta.Text = config.CodEmpresas
            ucConfiguracoesSyngenta.Instance.txtCodFornecedoresSyngenta.Text = config.CodFornecedores
            ucConfiguracoesSyngenta.Instance.txtHorarioSalvarSyngenta.Text = config.HorarioSalvar

            txtBancoSQL.Text = config.BancoSQL
            txtServidorSQL.Text = config.ServidorSQL
            txtUsuarioSQL.Text = config.UserSQL
            txtSenhaSQL.Text = config.SenhaSQL

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.DOW Then

            ucConfiguracoesDow.Instance.txtDiretorioSalvarDow.Text = config.Diretorio
            ucConfiguracoesDow.Instance.txtCodEmpresasDow.Text = config.CodEmpresas
            ucConfiguracoesDow.Instance.txtCodFornecedoresDow.Text = config.CodFornecedores
            ' CodClientes is read only here and written only by the matching branch in
            ' GravarConfiguracoes.
            ucConfiguracoesDow.Instance.txtCodClietnesDow.Text = config.CodClientes
            ucConfiguracoesDow.Instance.txtHorarioSalvarDow.Text = config.HorarioSalvar

            txtBancoSQL.Text = config.BancoSQL
            txtServidorSQL.Text = config.ServidorSQL
            txtUsuarioSQL.Text = config.UserSQL
            txtSenhaSQL.Text = config.SenhaSQL

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Red_Bull Then

            ucConfiguracoesRedBull.Instance.txtDiretorioSalvarRedBull.Text = config.Diretorio
            ucConfiguracoesRedBull.Instance.txtCodEmpresasRedBull.Text = config.CodEmpresas
            ucConfiguracoesRedBull.Instance.txtCodFornecedoresRedBull.Text = config.CodFornecedores
            ucConfiguracoesRedBull.Instance.txtHorarioSalvarRedBull.Text = config.HorarioSalvar

            txtBancoSQL.Text = config.BancoSQL
            txtServidorSQL.Text = config.ServidorSQL
            txtUsuarioSQL.Text = config.UserSQL
            txtSenhaSQL.Text = config.SenhaSQL

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Integracao_Campari Then

            ucConfiguracoesCampari.Instance.txtDiretorioSalvarCampari.Text = config.Diretorio
            ucConfiguracoesCampari.Instance.txtCodEmpresasCampari.Text = config.CodEmpresas
            ucConfiguracoesCampari.Instance.txtCodFornecedoresCampari.Text = config.CodFornecedores
            ' SiglaFornecedor is read only by this branch and written only by its counterpart in
            ' GravarConfiguracoes.
            ucConfiguracoesCampari.Instance.txtSiglaFornecedorCampari.Text = config.SiglaFornecedor
            ucConfiguracoesCampari.Instance.txtHorarioSalvarCampari.Text = config.HorarioSalvar

            txtBancoSQL.Text = config.BancoSQL
            txtServidorSQL.Text = config.ServidorSQL
            txtUsuarioSQL.Text = config.UserSQL
            txtSenhaSQL.Text = config.SenhaSQL

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.DJPDV Then

            ' Most of this type's config fields carry its own suffix. CodStatusPreVenda and
            ' CodUsuario have no suffix, and the import types below also fill them.
            ucConfiguracoesDJPDV.Instance.txtDiretorioLeituraDJPDV.Text = config.DiretorioLeituraDJPDV
            ucConfiguracoesDJPDV.Instance.txtDiretorioGravacaoDJPDV.Text = config.DiretorioGravacaoDJPDV
            ucConfiguracoesDJPDV.Instance.txtCodEmpresasDJPDV.Text = config.CodEmpresaDJPDV
            ucConfiguracoesDJPDV.Instance.txtCodStatusPreVendaDJPDV.Text = config.CodStatusPreVenda
            ucConfiguracoesDJPDV.Instance.txtBancoCaixaDJPDV.Text = config.BancoCaixaVendasDJPDV
            ucConfiguracoesDJPDV.Instance.txtTempoSincronizacaoDJPDV.Text = config.TempoSincronizacaoDJPDV
            ucConfiguracoesDJPDV.Instance.txtCodBandeiraCartaoDJPDV.Text = config.CodBandeiraCartaoDJPDV
            ucConfiguracoesDJPDV.Instance.txtCodTabelaPrecosDJPDV.Text = config.CodTabelaPrecoDJPDV
            ucConfiguracoesDJPDV.Instance.txtCodNaturezaOperacaoDJPDV.Text = config.CodNaturezaOperacaoDJPDV
            ucConfiguracoesDJPDV.Instance.txtCodUsusarioDJPDV.Text = config.CodUsuario

            ' The two URL boxes are shared with every other type that shows the web-service panel,
            ' just as the SQL boxes are.
            txtUrlWebServicePDV.Text = config.UrlWebServiceSQL
            txtUrlWebServicePDVDSi.Text = config.UrlWebServiceEvraLixPDVSQL

            If config.CodControlePreVendaDJPDV = 0 Then

                config.CodControlePreVendaDJPDV = 1

            End If

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Importacao_PreVendas Then

            ' Reads the config fields named after the type above, because this type saves into
            ' those same fields.
            ucConfiguracoesImpPreVenda.Instance.txtDiretorioLeituraImpPreVenda.Text = config.DiretorioLeituraDJPDV
            ucConfiguracoesImpPreVenda.Instance.txtCodEmpresasImpPreVenda.Text = config.CodEmpresaDJPDV
            ucConfiguracoesImpPreVenda.Instance.txtCodStatusPreVendaImpPreVenda.Text = config.CodStatusPreVenda
            ucConfiguracoesImpPreVenda.Instance.txtCodTabelaPrecoImpPreVenda.Text = config.CodTabelaPrecoDJPDV
            ucConfiguracoesImpPreVenda.Instance.txtCodUsuarioImpPreVenda.Text = config.CodUsuario

            txtUrlWebServicePDV.Text = config.UrlWebServiceSQL
            txtUrlWebServicePDVDSi.Text = config.UrlWebServiceEvraLixPDVSQL

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Importacao_ItensPreVenda Then

            ' Loads only two fields plus the URLs. The price table comes from CodTabelaPrecoDJPDV,
            ' the same field used by the two branches above.
            ucConfiguracoesImpItensPreVenda.Instance.txtCodTabelaPrecoImpItensPreVenda.Text = config.CodTabelaPrecoDJPDV
            ucConfiguracoesImpItensPreVenda.Instance.txtCodUsuarioImpItensPreVenda.Text = config.CodUsuario

            txtUrlWebServicePDV.Text = config.UrlWebServiceSQL
            txtUrlWebServicePDVDSi.Text = config.UrlWebServiceEvraLixPDVSQL

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.SigiAuryn Then

            ' The second group's interval comes from IntervaloMinutos, the same config field that
            ' the e-commerce branch below uses for its interval.
            ucConfiguracoesSigiAuryn.Instance.txtTokenApiAuryn.Text = config.TokenApiAuryn
            ucConfiguracoesSigiAuryn.Instance.txtUrlSistemaAuryn.Text = config.UrlSistemaAuryn
            ucConfiguracoesSigiAuryn.Instance.txtIntervaloMinutosAuryn.Text = config.IntervaloMinutos

            ' The first group uses the general TokenApi, UrlSistema and Diretorio fields, which
            ' other API-based types also write.
            ucConfiguracoesSigiAuryn.Instance.txtTokenApiSigi.Text = config.TokenApi
            ucConfiguracoesSigiAuryn.Instance.txtUrlSistemaSigi.Text = config.UrlSistema
            ucConfiguracoesSigiAuryn.Instance.txtDiretorioSigi.Text = config.Diretorio

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.ECommerces Then

            ' Reads the same shared token and URL fields as the branch above, and the interval
            ' from IntervaloMinutos.
            ucConfiguracoesECommerces.Instance.txtTokenApiECommerces.Text = config.TokenApi
            ucConfiguracoesECommerces.Instance.txtUrlSistemaECommerces.Text = config.UrlSistema
            ucConfiguracoesECommerces.Instance.txtIntervaloMinutos.Text = config.IntervaloMinutos
            ' The list must be assigned before CarregaGridECommerces, which builds the grid from
            ' it.
            ucConfiguracoesECommerces.Instance.ConfiguracoesECommerce = config.ConfiguracoesECommerce

            ' Fills dgwECommerces from the list just assigned. On save, GravarConfiguracoes
            ' rebuilds the list from these grid rows.
            ucConfiguracoesECommerces.Instance.CarregaGridECommerces()

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.TELTENIX Then

            ' The directory uses the shared Diretorio field; the credit limit below has its own
            ' field.
            ucConfiguracoesTELTENIX.Instance.txtDiretorioSalvarTELTENIX.Text = config.Diretorio
            ' The stored number is turned into text through FormatHelper, passing 2 and ','. On
            ' save, RetornaZero turns the box text back into a number.
            ucConfiguracoesTELTENIX.Instance.txtValorCreditoTELTENIX.Text = FormatHelper.ValorDecimalToString(config.ValorLimiteCredito, 2, ","c)

            txtBancoSQL.Text = config.BancoSQL
            txtServidorSQL.Text = config.ServidorSQL
            txtUsuarioSQL.Text = config.UserSQL
            txtSenhaSQL.Text = config.SenhaSQL

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Uniagro Then

            ' Six fields load into this type's control. The type shows no SQL or URL boxes, so
            ' none are filled here.
            ucConfiguracoesUniagro.Instance.txtUrlSistemaUniagro.Text = config.UrlSistema
            ucConfiguracoesUniagro.Instance.txtTokenApiUniagro.Text = config.TokenApi
            ucConfiguracoesUniagro.Instance.txtDiretorioSalvarUniagro.Text = config.Diretorio
            ucConfiguracoesUniagro.Instance.txtCodEmpresasUniagro.Text = config.CodEmpresas
            ucConfiguracoesUniagro.Instance.txtCodFornecedoresUniagro.Text = config.CodFornecedores
            ucConfiguracoesUniagro.Instance.txtHorarioSalvarUniagro.Text = config.HorarioSalvar

        End If

    End Sub

    ''' <summary>
    ''' Starts from the file's current contents, so fields the selected type does not write keep
    ''' their stored values. Fields shared between types, such as Diretorio, CodEmpresas, UrlSistema
    ''' and TokenApi, hold whatever the last saved type wrote.
    ''' </summary>
    Private Sub GravarConfiguracoes()
        ' The file is read again instead of reusing the object from load, so every field this save
        ' does not assign keeps the value currently in the file.
        Dim config As New Configuracoes()

        ' Every branch below assigns only a subset of the properties; this read supplies the rest.
        Serializacao(Of Configuracoes).Deserialize(config, Enumerados.pathArquivo.Configuracao)

        ' The branch below follows the type currently picked in the combo, not the type stored in
        ' the file.
        config.TipoSincronizador = cmbTipoSincronizador.SelectedValue

        ' Each branch writes only its own fields, and everything else in config stays as it was
        ' read above.
        If config.TipoSincronizador = Enumerados.TipoSincronizador.Integracao_Neogrid Then
            config.Diretorio = ucConfiguracoesNeogrid.Instance.txtDiretorioSalvarNeoGrid.Text
            config.CodEmpresas = ucConfiguracoesNeogrid.Instance.txtCodEmpresasNeoGrid.Text
            config.CodFornecedores = ucConfiguracoesNeogrid.Instance.txtCodFornecedoresNeoGrid.Text
            config.CodTabelaPrecos = ucConfiguracoesNeogrid.Instance.txtCodTabelaPrecoNeoGrid.Text
            config.HorarioSalvar = ucConfiguracoesNeogrid.Instance.txtHorarioSalvarNeoGrid.Text
            ' The SQL boxes are filled at load only for the stored type. After the user switches
            ' to another SQL type, they still hold the stored type's values, and those are what
            ' get saved here.
            config.BancoSQL = txtBancoSQL.Text
            config.ServidorSQL = txtServidorSQL.Text
            config.UserSQL = txtUsuarioSQL.Text
            config.SenhaSQL = txtSenhaSQL.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Accera Then
            ' Writes the shared UrlSistema, TokenApi, Diretorio and CodEmpresas fields, which
            ' other API-based types also write.
            config.UrlSistema = ucConfiguracoesAccera.Instance.txtUrlSistemaAccera.Text
            config.TokenApi = ucConfiguracoesAccera.Instance.txtTokenApiAccera.Text
            config.Diretorio = ucConfiguracoesAccera.Instance.txtDiretorioSalvarAccera.Text
            config.CodEmpresas = ucConfiguracoesAccera.Instance.txtCodEmpresasAccera.Text
            config.CodFornecedores = ucConfiguracoesAccera.Instance.txtCodFornecedoresAccera.Text
            config.CodEmpresasMatriz = ucConfiguracoesAccera.Instance.txtCodEmpresasMatrizAccera.Text
            config.HorarioSalvar = ucConfiguracoesAccera.Instance.txtHorarioSalvarAccera.Text
            ' The checkbox state is written straight back to the same property it was loaded from.
            config.NaoEnviarPedidos = ucConfiguracoesAccera.Instance.chkNaoEnviarPedidosAccera.Checked

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Vendas_PDV Then
            ' Reads only the form's SQL and web-service boxes; no user control is involved for
            ' this type.
            config.BancoSQL = txtBancoSQL.Text
            config.ServidorSQL = txtServidorSQL.Text
            config.UserSQL = txtUsuarioSQL.Text
            config.SenhaSQL = txtSenhaSQL.Text
            config.UrlWebServiceSQL = txtUrlWebServicePDV.Text
            config.UrlWebServiceEvraLixPDVSQL = txtUrlWebServicePDVDSi.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Pedidos_Qion Then

            ' Writes the same six fields as the branch above, so these two types leave identical
            ' data behind.
            config.BancoSQL = txtBancoSQL.Text
            config.ServidorSQL = txtServidorSQL.Text
            config.UserSQL = txtUsuarioSQL.Text
            config.SenhaSQL = txtSenhaSQL.Text
            config.UrlWebServiceSQL = txtUrlWebServicePDV.Text
            config.UrlWebServiceEvraLixPDVSQL = txtUrlWebServicePDVDSi.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Loreal_Accera Then

            ' Writes the directory and code fields shared with the other schedule-based types,
            ' then the four SQL boxes.
            config.Diretorio = ucConfiguracoesLorealAccera.Instance.txtDiretorioSalvarLorealAccera.Text
            config.CodEmpresas = ucConfiguracoesLorealAccera.Instance.txtCodEmpresasLorealAccera.Text
            config.CodFornecedores = ucConfiguracoesLorealAccera.Instance.txtCodFornecedoresLorealAccera.Text
            config.HorarioSalvar = ucConfiguracoesLorealAccera.Instance.txtHorarioSalvarLorealAccera.Text
            config.BancoSQL = txtBancoSQL.Text
            config.ServidorSQL = txtServidorSQL.Text
            config.UserSQL = txtUsuarioSQL.Text
            config.SenhaSQL = txtSenhaSQL.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Syngenta Then

            ' Same pattern as the branch above, writing into the same shared config fields.
            config.Diretorio = ucConfiguracoesSyngenta.Instance.txtDiretorioSalvarSyngenta.Text
            config.CodEmpresas = ucConfiguracoesSyngenta.Instance.txtCodEmpresasSyngenta.Text
            config.CodFornecedores = ucConfiguracoesSyngenta.Instance.txtCodFornecedoresSyngenta.Text
            config.HorarioSalvar = ucConfiguracoesSyngenta.Instance.txtHorarioSalvarSyngenta.Text
            config.BancoSQL = txtBancoSQL.Text
            config.ServidorSQL = txtServidorSQL.Text
            config.UserSQL = txtUsuarioSQL.Text
            config.SenhaSQL = txtSenhaSQL.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.DOW Then

            ' Same shared fields as the branch above, plus CodClientes.
            config.Diretorio = ucConfiguracoesDow.Instance.txtDiretorioSalvarDow.Text
            config.CodEmpresas = ucConfiguracoesDow.Instance.txtCodEmpresasDow.Text
            config.CodFornecedores = ucConfiguracoesDow.Instance.txtCodFornecedoresDow.Text
            ' CodClientes is the one field this type adds to the common pattern.
            config.CodClientes = ucConfiguracoesDow.Instance.txtCodClietnesDow.Text
            config.HorarioSalvar = ucConfiguracoesDow.Instance.txtHorarioSalvarDow.Text
            config.BancoSQL = txtBancoSQL.Text
            config.ServidorSQL = txtServidorSQL.Text
            config.UserSQL = txtUsuarioSQL.Text
            config.SenhaSQL = txtSenhaSQL.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Red_Bull Then

            ' Writes the same shared fields as the other schedule-based branches.
            config.Diretorio = ucConfiguracoesRedBull.Instance.txtDiretorioSalvarRedBull.Text
            config.CodEmpresas = ucConfiguracoesRedBull.Instance.txtCodEmpresasRedBull.Text
            config.CodFornecedores = ucConfiguracoesRedBull.Instance.txtCodFornecedoresRedBull.Text
            config.HorarioSalvar = ucConfiguracoesRedBull.Instance.txtHorarioSalvarRedBull.Text
            config.BancoSQL = txtBancoSQL.Text
            config.ServidorSQL = txtServidorSQL.Text
            config.UserSQL = txtUsuarioSQL.Text
            config.SenhaSQL = txtSenhaSQL.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Integracao_Campari Then

            ' Same pattern as the branches above, plus SiglaFornecedor.
            config.Diretorio = ucConfiguracoesCampari.Instance.txtDiretorioSalvarCampari.Text
            config.CodEmpresas = ucConfiguracoesCampari.Instance.txtCodEmpresasCampari.Text
            config.CodFornecedores = ucConfiguracoesCampari.Instance.txtCodFornecedoresCampari.Text
            ' SiglaFornecedor is written only by this branch.
            config.SiglaFornecedor = ucConfiguracoesCampari.Instance.txtSiglaFornecedorCampari.Text
            config.HorarioSalvar = ucConfiguracoesCampari.Instance.txtHorarioSalvarCampari.Text
            config.BancoSQL = txtBancoSQL.Text
            config.ServidorSQL = txtServidorSQL.Text
            config.UserSQL = txtUsuarioSQL.Text
            config.SenhaSQL = txtSenhaSQL.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.DJPDV Then

            ' All ten text boxes are copied as typed. The time interval and the codes are not
            ' converted to numbers at this step.
            config.DiretorioLeituraDJPDV = ucConfiguracoesDJPDV.Instance.txtDiretorioLeituraDJPDV.Text
            config.DiretorioGravacaoDJPDV = ucConfiguracoesDJPDV.Instance.txtDiretorioGravacaoDJPDV.Text
            config.CodEmpresaDJPDV = ucConfiguracoesDJPDV.Instance.txtCodEmpresasDJPDV.Text
            config.CodStatusPreVenda = ucConfiguracoesDJPDV.Instance.txtCodStatusPreVendaDJPDV.Text
            config.TempoSincronizacaoDJPDV = ucConfiguracoesDJPDV.Instance.txtTempoSincronizacaoDJPDV.Text
            config.CodBandeiraCartaoDJPDV = ucConfiguracoesDJPDV.Instance.txtCodBandeiraCartaoDJPDV.Text
            config.CodTabelaPrecoDJPDV = ucConfiguracoesDJPDV.Instance.txtCodTabelaPrecosDJPDV.Text
            config.CodNaturezaOperacaoDJPDV = ucConfiguracoesDJPDV.Instance.txtCodNaturezaOperacaoDJPDV.Text
            config.BancoCaixaVendasDJPDV = ucConfiguracoesDJPDV.Instance.txtBancoCaixaDJPDV.Text
            ' CodUsuario is also written by both import types below, so whichever of these types
            ' saves last sets it.
            config.CodUsuario = ucConfiguracoesDJPDV.Instance.txtCodUsusarioDJPDV.Text

            ' Writes the URLs from the shared boxes, like every other type that shows the
            ' web-service panel.
            config.UrlWebServiceSQL = txtUrlWebServicePDV.Text
            config.UrlWebServiceEvraLixPDVSQL = txtUrlWebServicePDVDSi.Text

            ' A control value of 0 is replaced by 1. Any other value already in the file is kept,
            ' because config was read from it.
            If config.CodControlePreVendaDJPDV = 0 Then

                config.CodControlePreVendaDJPDV = 1

            End If

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Importacao_PreVendas Then

            ' Writes into several of the config fields that the branch above also uses, replacing
            ' the values it stored.
            config.DiretorioLeituraDJPDV = ucConfiguracoesImpPreVenda.Instance.txtDiretorioLeituraImpPreVenda.Text
            config.CodEmpresaDJPDV = ucConfiguracoesImpPreVenda.Instance.txtCodEmpresasImpPreVenda.Text
            config.CodStatusPreVenda = ucConfiguracoesImpPreVenda.Instance.txtCodStatusPreVendaImpPreVenda.Text
            config.CodTabelaPrecoDJPDV = ucConfiguracoesImpPreVenda.Instance.txtCodTabelaPrecoImpPreVenda.Text
            config.CodUsuario = ucConfiguracoesImpPreVenda.Instance.txtCodUsuarioImpPreVenda.Text

            config.UrlWebServiceSQL = txtUrlWebServicePDV.Text
            config.UrlWebServiceEvraLixPDVSQL = txtUrlWebServicePDVDSi.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Importacao_ItensPreVenda Then

            ' Overwrites only the price table and user code; the other fields shared with the two
            ' types above keep their stored values.
            config.CodTabelaPrecoDJPDV = ucConfiguracoesImpItensPreVenda.Instance.txtCodTabelaPrecoImpItensPreVenda.Text
            config.CodUsuario = ucConfiguracoesImpItensPreVenda.Instance.txtCodUsuarioImpItensPreVenda.Text

            config.UrlWebServiceSQL = txtUrlWebServicePDV.Text
            config.UrlWebServiceEvraLixPDVSQL = txtUrlWebServicePDVDSi.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.SigiAuryn Then

            ' The first group goes into the general token, URL and directory fields used by other
            ' API-based types.
            config.TokenApi = ucConfiguracoesSigiAuryn.Instance.txtTokenApiSigi.Text
            config.UrlSistema = ucConfiguracoesSigiAuryn.Instance.txtUrlSistemaSigi.Text
            config.Diretorio = ucConfiguracoesSigiAuryn.Instance.txtDiretorioSigi.Text

            ' The second group has dedicated config fields, apart from the interval.
            config.TokenApiAuryn = ucConfiguracoesSigiAuryn.Instance.txtTokenApiAuryn.Text
            config.UrlSistemaAuryn = ucConfiguracoesSigiAuryn.Instance.txtUrlSistemaAuryn.Text
            ' The interval is assigned from the box text directly, with no RetornaZero call,
            ' unlike the credit limit further down.
            config.IntervaloMinutos = ucConfiguracoesSigiAuryn.Instance.txtIntervaloMinutosAuryn.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.ECommerces Then

            ' Uses the same shared token, URL and interval fields as the branch above.
            config.TokenApi = ucConfiguracoesECommerces.Instance.txtTokenApiECommerces.Text
            config.UrlSistema = ucConfiguracoesECommerces.Instance.txtUrlSistemaECommerces.Text
            config.IntervaloMinutos = ucConfiguracoesECommerces.Instance.txtIntervaloMinutos.Text

            ' The e-commerce list is rebuilt from the grid rows rather than merged, so rows
            ' removed from the grid are dropped from the file.
            config.ConfiguracoesECommerce = New List(Of ConfiguracaoECommerce)

            ' Declared once outside the loop, but a new instance is assigned to it for every row.
            Dim configECommerce As ConfiguracaoECommerce

            ' Cells are read by position: 0 code, 1 order status, 2 integrate orders, 3 sync days,
            ' 4 integrate products. Reordering the grid columns changes which field each value is
            ' saved into.
            For Each row As DataGridViewRow In ucConfiguracoesECommerces.Instance.dgwECommerces.Rows

                ' A new object for each row. Reusing one instance would leave every list entry
                ' pointing at the same object, holding the last row's values.
                configECommerce = New ConfiguracaoECommerce
                ' The code and the sync-days cells go through ConversorHelper.Int rather than a
                ' direct cast, because a grid cell's Value is typed Object.
                configECommerce.Cod = ConversorHelper.Int(row.Cells(0).Value)
                configECommerce.StatusPedidoIntegrar = row.Cells(1).Value.ToString()
                ' The two yes/no cells, at positions 2 and 4, are converted with
                ' ConversorHelper.Bool.
                configECommerce.IntegrarPedidos = ConversorHelper.Bool(row.Cells(2).Value)
                configECommerce.DiasSincronizacaoPedidos = ConversorHelper.Int(row.Cells(3).Value)
                configECommerce.IntegrarProdutos = ConversorHelper.Bool(row.Cells(4).Value)
                ' Rows are added in grid order, so the saved list follows the order shown on
                ' screen.
                config.ConfiguracoesECommerce.Add(configECommerce)

            Next

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.TELTENIX Then

            ' Writes the directory into the shared Diretorio field.
            config.Diretorio = ucConfiguracoesTELTENIX.Instance.txtDiretorioSalvarTELTENIX.Text
            ' Saves the number RetornaZero returns for the box text, not the text itself.
            config.ValorLimiteCredito = modi.RetornaZero(ucConfiguracoesTELTENIX.Instance.txtValorCreditoTELTENIX.Text)
            ' Like the other SQL types, this branch saves whatever the shared SQL boxes currently
            ' hold, even though BtnOK_Click does not check them for this type.
            config.BancoSQL = txtBancoSQL.Text
            config.ServidorSQL = txtServidorSQL.Text
            config.UserSQL = txtUsuarioSQL.Text
            config.SenhaSQL = txtSenhaSQL.Text

        ElseIf config.TipoSincronizador = Enumerados.TipoSincronizador.Uniagro Then

            ' Writes the same shared URL, token, directory and code fields that other API-based
            ' types write. This type touches no SQL or URL fields.
            config.UrlSistema = ucConfiguracoesUniagro.Instance.txtUrlSistemaUniagro.Text
            config.TokenApi = ucConfiguracoesUniagro.Instance.txtTokenApiUniagro.Text
            config.Diretorio = ucConfiguracoesUniagro.Instance.txtDiretorioSalvarUniagro.Text
            config.CodEmpresas = ucConfiguracoesUniagro.Instance.txtCodEmpresasUniagro.Text
            config.CodFornecedores = ucConfiguracoesUniagro.Instance.txtCodFornecedoresUniagro.Text
            config.HorarioSalvar = ucConfiguracoesUniagro.Instance.txtHorarioSalvarUniagro.Text

        End If


        ' As the message below tells the user, the synchroniser must be restarted for the saved
        ' values to apply.
        modi.SalvaConfiguracao(config)

        ' Shown only after SalvaConfiguracao returns, so the user reads it once the new values
        ' have been handed over for saving.
        MsgBox("Para que as novas configurações entrem em vigor será necessário reiniciar o Sincronizador", MsgBoxStyle.Information, "Atenção!")

        ' Closes only after the user dismisses the message.
        Me.Close()


    End Sub

    Private Sub rblIntegracaoNeogrid_CheckedChanged(sender As Object, e As EventArgs)
        MostraIntegracao()
    End Sub

    ''' <summary>
    ''' Rebuilds the layout from scratch for the selected type. It resets the size, hides the three
    ''' optional panels, shows the ones this type needs, and then adds the height of each visible
    ''' panel. The panels sit in a top-down FlowLayoutPanel, which skips hidden controls, so the
    ''' visible ones stack without gaps. A new type needs a branch here and also in BtnOK_Click,
    ''' CarregaConfiguracoes and GravarConfiguracoes.
    ''' </summary>
    Private Sub MostraIntegracao()

        ' Base height before the visible panels are added. For the Neogrid type: 90 + 64 (SQL
        ' panel) + 113 (pnlConfiguracao) + 35 (buttons) = 302.
        Me.Height = 90
        ' Width is reset along with the height, so no size from the previously selected type
        ' carries over.
        Me.Width = 550

        ' All three optional panels start hidden, and each branch turns on only the ones its type
        ' uses. A type with no branch ends with the base height plus the buttons: 90 + 35 = 125.
        pnlConfiguracaoBancoSQL.Visible = False
        pnlConfiguracaoWSPDVSQL.Visible = False
        pnlConfiguracao.Visible = False

        ' SelectedValue is an Object compared with each enum member in turn. The first match
        ' decides the layout.
        If cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Integracao_Neogrid Then

            ' This type shows the SQL panel and its own user control, but not the web-service
            ' panel.
            pnlConfiguracaoBancoSQL.Visible = True
            pnlConfiguracao.Visible = True
            ' Each type sets pnlConfiguracao's height to fit its control, and the window height
            ' below is derived from it.
            pnlConfiguracao.Height = 113

            ' User controls are added to pnlConfiguracao once and never removed, so after a few
            ' type changes several Fill-docked controls overlap there. BringToFront is what makes
            ' the selected one visible, which is why both branches call it.
            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesNeogrid.Instance) Then

                ' The control is added only once. Later selections of this type take the Else path
                ' and only bring it to the front.
                pnlConfiguracao.Controls.Add(ucConfiguracoesNeogrid.Instance)
                ' Fill makes the control take the whole panel, so the panel height set above
                ' decides how much of the control shows.
                ucConfiguracoesNeogrid.Instance.Dock = DockStyle.Fill
                ucConfiguracoesNeogrid.Instance.BringToFront()

            Else

                ucConfiguracoesNeogrid.Instance.BringToFront()

            End If


        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Accera Then

            ' Neither the SQL nor the web-service panel is shown for this type, giving 90 + 191 +
            ' 35 = 316.
            pnlConfiguracao.Height = 191
            pnlConfiguracao.Visible = True

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesAccera.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesAccera.Instance)
                ucConfiguracoesAccera.Instance.Dock = DockStyle.Fill
                ucConfiguracoesAccera.Instance.BringToFront()

            Else

                ucConfiguracoesAccera.Instance.BringToFront()

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Vendas_PDV Then

            ' This type shows no user control. pnlConfiguracao stays hidden, and so does every
            ' control added to it earlier.
            pnlConfiguracaoBancoSQL.Visible = True
            pnlConfiguracaoWSPDVSQL.Visible = True

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Pedidos_Qion Then

            ' Shows the same two panels as the branch above, so the window is the same size.
            pnlConfiguracaoBancoSQL.Visible = True
            pnlConfiguracaoWSPDVSQL.Visible = True

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Loreal_Accera Then

            ' 90 + 64 + 100 + 35 = 289. The next three branches use the same panels and the same
            ' 100, so they produce the same height.
            pnlConfiguracaoBancoSQL.Visible = True
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 100


            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesLorealAccera.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesLorealAccera.Instance)
                ucConfiguracoesLorealAccera.Instance.Dock = DockStyle.Fill
                ucConfiguracoesLorealAccera.Instance.BringToFront()

            Else

                ucConfiguracoesLorealAccera.Instance.BringToFront()

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Syngenta Then

            ' Same panels and heights as the branch above, giving a 289-high window.
            pnlConfiguracaoBancoSQL.Visible = True
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 100

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesSyngenta.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesSyngenta.Instance)
                ucConfiguracoesSyngenta.Instance.Dock = DockStyle.Fill
                ucConfiguracoesSyngenta.Instance.BringToFront()

            Else

                ucConfiguracoesSyngenta.Instance.BringToFront()

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Red_Bull Then

            ' Same layout again: SQL panel plus a 100-high user control.
            pnlConfiguracaoBancoSQL.Visible = True
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 100

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesRedBull.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesRedBull.Instance)
                ucConfiguracoesRedBull.Instance.Dock = DockStyle.Fill
                ucConfiguracoesRedBull.Instance.BringToFront()

            Else

                ucConfiguracoesRedBull.Instance.BringToFront()

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.DOW Then

            ' Same 289-high layout as the three branches above.
            pnlConfiguracaoBancoSQL.Visible = True
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 100

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesDow.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesDow.Instance)
                ucConfiguracoesDow.Instance.Dock = DockStyle.Fill
                ucConfiguracoesDow.Instance.BringToFront()

            Else

                ucConfiguracoesDow.Instance.BringToFront()

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Integracao_Campari Then

            ' Same layout as the branches above; only the docked user control differs.
            pnlConfiguracaoBancoSQL.Visible = True
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 100

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesCampari.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesCampari.Instance)
                ucConfiguracoesCampari.Instance.Dock = DockStyle.Fill
                ucConfiguracoesCampari.Instance.BringToFront()

            Else

                ucConfiguracoesCampari.Instance.BringToFront()

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.DJPDV Then

            ' Shows the web-service and config panels only: 90 + 60 + 200 + 35 = 385.
            pnlConfiguracaoWSPDVSQL.Visible = True
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 200

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesDJPDV.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesDJPDV.Instance)
                ucConfiguracoesDJPDV.Instance.Dock = DockStyle.Fill
                ucConfiguracoesDJPDV.Instance.BringToFront()

            Else

                ucConfiguracoesDJPDV.Instance.BringToFront()

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Importacao_PreVendas Then

            ' Shows the web-service panel and a short user control: 90 + 60 + 95 + 35 = 280.
            pnlConfiguracaoWSPDVSQL.Visible = True
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 95

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesImpPreVenda.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesImpPreVenda.Instance)
                ucConfiguracoesImpPreVenda.Instance.Dock = DockStyle.Fill
                ucConfiguracoesImpPreVenda.Instance.BringToFront()

            Else

                ucConfiguracoesImpPreVenda.Instance.BringToFront()

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Importacao_ItensPreVenda Then

            ' 90 + 60 + 35 + 35 = 220, the shortest layout that shows a user control.
            pnlConfiguracaoWSPDVSQL.Visible = True
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 35

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesImpItensPreVenda.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesImpItensPreVenda.Instance)
                ucConfiguracoesImpItensPreVenda.Instance.Dock = DockStyle.Fill
                ucConfiguracoesImpItensPreVenda.Instance.BringToFront()

            Else

                ucConfiguracoesImpItensPreVenda.Instance.BringToFront()

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.SigiAuryn Then

            ' Shows the config panel only: 90 + 270 + 35 = 395.
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 270

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesSigiAuryn.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesSigiAuryn.Instance)
                ucConfiguracoesSigiAuryn.Instance.Dock = DockStyle.Fill
                ucConfiguracoesSigiAuryn.Instance.BringToFront()

            Else

                ucConfiguracoesSigiAuryn.Instance.BringToFront()

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.ECommerces Then

            ' 90 + 355 + 35 = 480, the tallest layout and the only one that is 700 wide.
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 355
            ' Only this type widens the window; the reset to 550 at the top of this method narrows
            ' it again when another type is picked.
            Me.Width = 700

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesECommerces.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesECommerces.Instance)
                ucConfiguracoesECommerces.Instance.Dock = DockStyle.Fill
                ucConfiguracoesECommerces.Instance.BringToFront()

            Else

                ucConfiguracoesECommerces.Instance.BringToFront()

            End If

            ' The combos are rebound every time this type is shown.
            MontaCombo(Of ComboboxItem)(ucConfiguracoesECommerces.Instance.cmbIntegrarPedido, MontaListaItensECommerceTipoIntegrar(), False, "Value", "Text")

            MontaCombo(Of ComboboxItem)(ucConfiguracoesECommerces.Instance.cmbIntegrarProduto, MontaListaItensECommerceTipoIntegrar(), False, "Value", "Text")


            ' The tooltip texts are attached here rather than once at load, so they exist only
            ' after this type has been shown at least once.
            Dim sMensagemToolTipStatusPedidosIntegrar As String = "Para informar mais de um status utilizar o separador ';'. Ex.: status1;status2" & Environment.NewLine &
                "Para filtrar por todos os status este campo deve ficar em branco."

            ' SetToolTip replaces any earlier text for the same label, so repeated visits to this
            ' type do not stack tooltips.
            tlpStatusPedidosIntegrar.SetToolTip(ucConfiguracoesECommerces.Instance.lblToolTipStatusPedidosIntegrar, sMensagemToolTipStatusPedidosIntegrar)

            Dim sMensagemToolTipDiasSincronizacao As String = "Quantidade de dias para fazer a sincronização dos pedidos do e-commerce."

            ' Attached to the label beside the sync-days field, and reattached on every visit in
            ' the same way as the tooltip above.
            tlpDiasSincronizacao.SetToolTip(ucConfiguracoesECommerces.Instance.lblToolDiasSincronizacao, sMensagemToolTipDiasSincronizacao)

            ' Runs every time this type is shown, including during load, so the box is reset to 15
            ' whenever the user switches back to this type.
            ucConfiguracoesECommerces.Instance.txtDiasSincronizacaoPedidos.Text = "15"

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.TELTENIX Then

            ' Shows the SQL panel and a short user control: 90 + 64 + 63 + 35 = 252.
            pnlConfiguracaoBancoSQL.Visible = True
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 63

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesTELTENIX.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesTELTENIX.Instance)
                ucConfiguracoesTELTENIX.Instance.Dock = DockStyle.Fill
                ucConfiguracoesTELTENIX.Instance.BringToFront()

            Else

                ucConfiguracoesTELTENIX.Instance.BringToFront()

            End If

        ElseIf cmbTipoSincronizador.SelectedValue = Enumerados.TipoSincronizador.Uniagro Then

            ' No SQL or web-service panel for this type: 90 + 165 + 35 = 290.
            pnlConfiguracao.Visible = True
            pnlConfiguracao.Height = 165

            If Not pnlConfiguracao.Controls.Contains(ucConfiguracoesUniagro.Instance) Then

                pnlConfiguracao.Controls.Add(ucConfiguracoesUniagro.Instance)
                ucConfiguracoesUniagro.Instance.Dock = DockStyle.Fill
                ucConfiguracoesUniagro.Instance.BringToFront()

            Else

                ucConfiguracoesUniagro.Instance.BringToFront()

            End If

            ' As with the e-commerce tooltips, these are attached every time this type is shown.
            Dim sMensagemToolTipCodigoEmpresasUniagro As String =
                "Para informar mais de um código de empresa utilizar o separador ','. Ex.: 1,2"

            ' The label receiving each tooltip belongs to the user control just docked, so the
            ' control must exist before this call.
            tlpCodigosEmpresasUniagro.SetToolTip(ucConfiguracoesUniagro.Instance.lblToolTipCodigoEmpresas, sMensagemToolTipCodigoEmpresasUniagro)

            Dim sMensagemToolTipCodigoFornecedoresUniagro As String =
                "Para informar mais de um código de fornecedor utilizar o separador ','. Ex.: 1,2"

            tlpCodigosFornecedoresUniagro.SetToolTip(ucConfiguracoesUniagro.Instance.lblToolTipCodigoFornecedores, sMensagemToolTipCodigoFornecedoresUniagro)

        End If

        ' pnlConfiguracao's height is the one set in the branch above; the other panels keep their
        ' designer heights (SQL 64, web service 60, buttons 35). For Vendas_PDV: 90 + 64 + 60 + 35
        ' = 249.
        If pnlConfiguracaoBancoSQL.Visible Then
            ' The order of these additions does not affect the sum; only visibility decides which
            ' heights count.
            Me.Height += pnlConfiguracaoBancoSQL.Height
        End If

        If pnlConfiguracaoWSPDVSQL.Visible Then
            Me.Height += pnlConfiguracaoWSPDVSQL.Height
        End If

        If pnlConfiguracao.Visible Then
            Me.Height += pnlConfiguracao.Height
        End If

        ' This method never hides pnlBotoes, so its height is added on every call unless other
        ' code hides it.
        If pnlBotoes.Visible Then
            Me.Height += pnlBotoes.Height
        End If

        ' Re-centres after every resize, since the height differs per type.
        AtualizaLocalizacaoFormulario()

    End Sub

    ''' <summary>
    ''' Every type change rebuilds the layout. This also fires when CarregaConfiguracoes assigns the
    ''' stored type.
    ''' </summary>
    Private Sub cmbTipoSincronizador_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTipoSincronizador.SelectedIndexChanged

        ' This is the same layout rebuild that Load calls directly when the stored type is already
        ' selected and no change event fires.
        MostraIntegracao()

    End Sub

    ''' <summary>
    ''' Adding a type here only makes it selectable. It still needs a branch in each method that
    ''' switches on the type.
    ''' </summary>
    Private Function MontaListaEnumeradosTipoSincronizador() As List(Of ComboboxItem)

        ' A new list is built on each call. Each item carries the enum member as Value and a
        ' display label as Text, the two property names passed to MontaCombo.
        Dim _listComboSincronizador As New List(Of ComboboxItem)

        ' Items are added in enum order here; the OrderBy at the end decides the order shown in
        ' the combo.
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.Vendas_PDV, .Text = "Vendas PDV"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.Pedidos_Qion, .Text = "Pedidos Qion"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.Integracao_Neogrid, .Text = "Integração Neogrid"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.Accera, .Text = "Accera"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.Loreal_Accera, .Text = "Loreal Accera"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.Syngenta, .Text = "Syngenta"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.Red_Bull, .Text = "Red Bull"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.DOW, .Text = "DOW"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.Integracao_Campari, .Text = "Integração Campari"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.DJPDV, .Text = "DJPDV"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.Importacao_PreVendas, .Text = "Importação Pré-Vendas (Fundação Pró-Sementes)"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.Importacao_ItensPreVenda, .Text = "Importação Itens Pré-Venda"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.SigiAuryn, .Text = "Sigi | Auryn"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.ECommerces, .Text = "ECommerces"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.TELTENIX, .Text = "TELTENIX"})
        _listComboSincronizador.Add(New ComboboxItem() With {.Value = Enumerados.TipoSincronizador.Uniagro, .Text = "UNIAGRO"})

        ' The combo lists types alphabetically by text, not in enum order. OrderBy uses the
        ' default string comparer, not this file's Option Compare Text.
        Return _listComboSincronizador.OrderBy(Function(x) x.Text).ToList()

    End Function

    ''' <summary>
    ''' Builds a new list on each call. Two combos bound to one list object would share a single
    ''' binding position and change together.
    ''' </summary>
    Private Function MontaListaItensECommerceTipoIntegrar() As List(Of ComboboxItem)

        ' Value 1 is paired with "Sim" and 0 with "Não". Unlike the type list, this one is
        ' returned unsorted, in the order added.
        Dim _listComboSincronizador As New List(Of ComboboxItem)

        _listComboSincronizador.Add(New ComboboxItem() With {.Value = 1, .Text = "Sim"})

        _listComboSincronizador.Add(New ComboboxItem() With {.Value = 0, .Text = "Não"})

        Return _listComboSincronizador

    End Function

End Class
