' Holds the sale-item and NFC-e operations of the point-of-sale module. GravaItemVenda loads the
' current item list from a serialized file and either merges the new product into a matching line
' or builds a new line. It then applies promotion rules, may check price and discount through the
' web service, and writes the whole list back. Most of the other methods branch on
' Configuracao.Rede: in Servidor mode they delegate to WS, and otherwise they query or update the
' local database through modiDB. The shared field Mensagem receives the latest result from several
' calls, and WS.Timeout is raised to 15000 only around validation calls and then reset to 9999999.
Imports System.Text
Imports AtualizacaoDataBase
Imports Evvavex.RegrasPromocoes
Imports Evvavex.RegrasPromocoes.Util.Enumerados
Imports Evvavex.Util
Imports Jalritor.ERP.PDV.Entidades
Imports Jalritor.ERP.PDV.WS_AlvoLin
Imports Jalritor.PAF
Imports Jalritor.Util
Imports Jalritor.Util.API
Imports Jalritor.Util.Forms
Imports Jalritor.Util.UI

Partial Public Class MOD_PDV

    ''' <summary>
    ''' Returns "" when the item is saved, "Não Liberado" when price release is refused or
    ''' validation reports an error, and "Erro: Gravando Item: " plus the message on any exception.
    ''' When the operator declines to continue without ERP contact, it returns an empty string
    ''' without writing the file. Optional Decimal, Integer and Boolean parameters defaulted to
    ''' Nothing arrive as 0 or False.
    ''' </summary>
    Public Function GravaItemVenda( _
                           ByVal CodProdutos As Integer, _
                           ByVal Descricao As String, _
                           ByVal Unidade As String, _
                           ByVal Quantidade As Decimal, _
                           ByVal ValorUnitario As Decimal, _
                           ByVal PercentualDescontoAcrescimo As Decimal, _
                           ByVal CodProdutosGradeTipo As Integer, _
                           ByVal Grade As String, _
                           ByVal ObservacoesNF As String, _
                           ByVal ControlarLote As Integer, _
                           ByVal Lotes As List(Of ItemVendaLotes), _
                           ByVal PostosTanquesBombasBicos As String, _
                           ByVal CodProdutosGrupos As Integer, _
                           ByVal CodProdutosPrecosTipos As Integer, _
                           ByVal AgruparProdutosIguais As Boolean, _
                           ByVal precoTabela As Decimal, _
                           ByVal marca As String, _
                           ByVal codProdutosKitPai As Integer, _
                           ByVal descricaoProdutosKitPai As String, _
                           ByVal controlarGrade As Integer, _
                           Optional ByVal CodClientesPrecosEspecifico As Integer = 0, _
                           Optional ByVal CodAgendamentoEntregaTipos As Integer = 0, _
                           Optional ByVal ValorDescontoUnitario As Decimal = Nothing, _
                           Optional ByVal ValorUnitarioModificado As Decimal = Nothing, _
                           Optional ByVal validarQuantidadeItensRegraPromocoes As ValidarQuantidadeItens = ValidarQuantidadeItens.SomaItensPreencher, _
                           Optional ByVal CodRegrasPromocoesItemSemSaldo As Integer = Nothing, _
                           Optional ByVal item As Integer = Nothing, _
                           Optional ByVal precoMinimoLiberado As Boolean = Nothing, _
                           Optional ByVal CodRegrasPromocoes As Integer = Nothing, _
                           Optional ByVal PercentualDescontoRegraPromocao As Decimal = Nothing, _
                           Optional ByVal ValorDescontoUnitarioRegraPromocao As Decimal = Nothing, _
                           Optional ByVal NaoValidarRegraPromocao As Boolean = Nothing, _
                           Optional ByVal Origem As String = "", _
                           Optional ByVal descontoUnitarioSenhaLiberacao As Decimal = Nothing, _
                           Optional ByVal CodOrdensServicosNewProdutos As Integer = Nothing, _
                           Optional ByVal CodProdutosMarcas As Integer = Nothing, _
                           Optional ByVal CodClientes As Integer = Nothing) _
                           As String

        Try

            ' The whole list is read here and the whole list is rewritten before the success
            ' return, so each call replaces the file contents rather than appending to it.
            Dim Itens As New List(Of ItemVenda)()
            Serializacao(Of ItemVenda).Deserialize(Itens, Entidades.Enumerados.pathArquivo.ItemVenda)

            Dim ItemVendaAtual As New ItemVenda()
            ' -1 means "add as a new line". It stays -1 whenever AgruparProdutosIguais is False,
            ' so no merge is attempted in that case.
            Dim PosicaoItem As Integer = -1
            Dim AcrescimoValor As Decimal = 0
            Dim PercentualValor As Decimal = 0

            'Tratamento Desconto e Acréscimo
            If PercentualDescontoAcrescimo < 0 Then 'Desconto
                ValorDescontoUnitario += (ValorUnitario * PercentualDescontoAcrescimo / 100) * -1
                PercentualValor = PercentualDescontoAcrescimo * -1
            Else 'Acréscimo
                AcrescimoValor = ValorUnitario * PercentualDescontoAcrescimo / 100
            End If

            ' Quantity and surcharge are normalized before they are used in matching and totals,
            ' so the merge comparison below sees the same rounded values that are stored.
            Quantidade = RetornaZero(FormataValor(Quantidade, True))
            AcrescimoValor = RetornaZero(FormataValor(AcrescimoValor, False))

            'Tratamento entre alteração de preço unitário ou desconto/acréscimo
            If ValorUnitarioModificado > 0 Then

                ValorUnitario = Format(ValorUnitarioModificado, "0.00######")

            Else

                ValorUnitario = RetornaZero(FormataValor(ValorUnitario + AcrescimoValor, True))

            End If

            ' Merging requires the same product, price table, final unit price, kit parent and
            ' brand. The same product at a different price therefore becomes a separate line.
            If AgruparProdutosIguais Then
                ' Products with a grid type are matched on grid type and grid text; products
                ' without one are matched on product group instead.
                If CodProdutosGradeTipo > 0 Then
                    PosicaoItem = Itens.FindIndex(Function(__ITens As ItemVenda) __ITens.CodProdutos = CodProdutos _
                                                                                 And __ITens.CodProdutosGradeTipo = CodProdutosGradeTipo _
                                                                                 And __ITens.Grade = Grade _
                                                                                 And __ITens.CodProdutosPrecosTipos = CodProdutosPrecosTipos _
                                                                                 And __ITens.ValorUnitario = ValorUnitario _
                                                                                 And __ITens.CodProdutosKitPai = codProdutosKitPai _
                                                                                 And __ITens.Marca = marca)
                Else
                    PosicaoItem = Itens.FindIndex(Function(__ITens As ItemVenda) __ITens.CodProdutos = CodProdutos _
                                                                                 And __ITens.CodProdutosPrecosTipos = CodProdutosPrecosTipos _
                                                                                 And __ITens.ValorUnitario = ValorUnitario _
                                                                                 And __ITens.CodProdutosGrupos = CodProdutosGrupos _
                                                                                 And __ITens.CodProdutosKitPai = codProdutosKitPai _
                                                                                 And __ITens.Marca = marca)
                End If
            End If

            ' Merge path: only quantity, total and lots change on the existing line. Its stored
            ' unit price, discount and surcharge stay as they were. Example: existing quantity 2
            ' plus 3 gives 5, and the total becomes the stored price times 5.
            If PosicaoItem >= 0 Then

                'Item já existe, completa informações para alterar (Grade ou Agrupar Produtos Iguais)

                ItemVendaAtual = Itens(PosicaoItem)

                Quantidade += RetornaZero(FormataValor(ItemVendaAtual.Quantidade, True))

                ItemVendaAtual.Quantidade = Quantidade
                ItemVendaAtual.ValorTotal = FormataValor(ItemVendaAtual.ValorUnitario * Quantidade, False)

                ' Incoming lots are matched on lot number, manufacturing date and expiry date. A
                ' match has its quantity increased; an unmatched lot object is appended as is.
                If ControlarLote = 1 Then

                    For Each lote As ItemVendaLotes In Lotes

                        Dim indexItem As Object =
                            ItemVendaAtual.Lotes.FindLastIndex(Function(ui) ui.Lote = lote.Lote _
                            And ui.DataFabricacao = lote.DataFabricacao _
                            And ui.DataValidade = lote.DataValidade)

                        If indexItem >= 0 Then
                            ItemVendaAtual.Lotes(CInt(indexItem)).Quantidade += lote.Quantidade
                        Else
                            ItemVendaAtual.Lotes.Add(lote)
                        End If
                    Next

                End If

                ' The updated line is written back at the same index, so this path never calls
                ' Itens.Add.
                Itens(PosicaoItem) = ItemVendaAtual

                ' After a merge, rules are reapplied across the whole list in the fixed
                ' SomaItensPreencher mode with no current item. The caller's
                ' validarQuantidadeItensRegraPromocoes value is not used on this path.
                Dim frmListaPreco As New MOD_RegrasPromocoes

                If frmListaPreco.ValidaRegraPromocao Then
                    frmListaPreco.AplicarRegras(ValidarQuantidadeItens.SomaItensPreencher, Nothing, Itens)
                End If

            Else

                ' Item numbers continue the list when none is given. With 3 lines already stored
                ' the new line becomes item 4.
                ItemVendaAtual.Item = If(item = Nothing OrElse item = 0, Itens.Count + 1, item)

                ItemVendaAtual.CodProdutos = CodProdutos
                ItemVendaAtual.CodProdutosGrupos = CodProdutosGrupos
                ItemVendaAtual.Descricao = Descricao
                ItemVendaAtual.CodProdutosGradeTipo = CodProdutosGradeTipo
                ' Only the text before the first "[" is kept, e.g. "M[x]" is stored as "M"; text
                ' without "[" is stored whole.
                ItemVendaAtual.Grade = Split(Grade, "[")(0)
                ItemVendaAtual.Unidade = Unidade
                ItemVendaAtual.ObservacoesNF = ObservacoesNF
                ItemVendaAtual.ControlarLote = ControlarLote
                ItemVendaAtual.ControlarGrade = controlarGrade
                ItemVendaAtual.Lotes = Lotes
                ItemVendaAtual.PostosTanquesBombasBicos = PostosTanquesBombasBicos
                ItemVendaAtual.PrecoTabela = precoTabela
                ItemVendaAtual.CodProdutosKitPai = codProdutosKitPai
                ItemVendaAtual.DescricaoProdutosKitPai = descricaoProdutosKitPai
                ItemVendaAtual.Marca = marca
                ItemVendaAtual.CodClientesPrecosEspecifico = CodClientesPrecosEspecifico
                ItemVendaAtual.CodAgendamentoEntregaTipos = CodAgendamentoEntregaTipos
                ItemVendaAtual.PrecoMinimoLiberado = precoMinimoLiberado

                ' A price table code of zero or less falls back to the configured default table.
                If CodProdutosPrecosTipos > 0 Then
                    ItemVendaAtual.CodProdutosPrecosTipos = CodProdutosPrecosTipos
                Else
                    ItemVendaAtual.CodProdutosPrecosTipos = Configuracao.CodTabelaPreco
                End If
                ItemVendaAtual.Quantidade = Quantidade
                ItemVendaAtual.ValorUnitario = ValorUnitario
                ' Total is unit price times quantity, e.g. 10.5 × 2 = 21, formatted via
                ' DecimalABNT and FormataValor.
                ItemVendaAtual.ValorTotal = FormataValor(ConversorHelper.DecimalABNT(ItemVendaAtual.ValorUnitario * ItemVendaAtual.Quantidade), False)
                ItemVendaAtual.PercentualDesconto = PercentualValor
                ItemVendaAtual.ValorDescontoUnitario = ValorDescontoUnitario
                ' Line discount is the unit discount times quantity, e.g. 0.5 × 2 = 1.
                ItemVendaAtual.ValorDesconto = FormataValor(ValorDescontoUnitario * Quantidade, False)
                ItemVendaAtual.AcrescimoValor = AcrescimoValor


                'Regras de promoção
                ItemVendaAtual.CodRegrasPromocoesItemSemSaldo = CodRegrasPromocoesItemSemSaldo

                ItemVendaAtual.DescontoUnitarioSenhaLiberacao = descontoUnitarioSenhaLiberacao

                ' The service-order product link is stored only when Origem is exactly "OS"; any
                ' other origin clears it to 0.
                If Origem = "OS" Then
                    ItemVendaAtual.CodOrdensServicosNewProdutos = CodOrdensServicosNewProdutos
                Else
                    ItemVendaAtual.CodOrdensServicosNewProdutos = 0
                End If

                ItemVendaAtual.CodProdutosMarcas = CodProdutosMarcas

                Dim frmListaPreco As New MOD_RegrasPromocoes
                ' In Servidor mode, when billing-rule validation passes for this origin, the rule
                ' values supplied by the caller are recorded on the item as given. In every other
                ' case the rules are recalculated with the caller's quantity mode against the
                ' whole list.
                If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor AndAlso frmListaPreco.ValidaRegraPromocaoFaturamento(Origem) Then

                    'Rede deve gravar apenas as regras aplicadas.
                    frmListaPreco.GravaRegraItem(
                        ItemVendaAtual, CodRegrasPromocoes, CodRegrasPromocoesItemSemSaldo, PercentualDescontoRegraPromocao, ValorDescontoUnitarioRegraPromocao)

                    If NaoValidarRegraPromocao Then
                        'Quando é a rede e estou chamando da tela de emissão automática, este flag está configurado em true, assim a validação não é feita.
                        'Ao sair da tela de emissão automática, é feita a validação para trazer todos os itens, já que poderão ter itens com regras propostas pela rede.
                        ItemVendaAtual.NaoValidarRegraPromocao = NaoValidarRegraPromocao
                    End If

                Else
                    If frmListaPreco.ValidaRegraPromocao Then

                        frmListaPreco.AplicarRegras(validarQuantidadeItensRegraPromocoes, ItemVendaAtual, Itens)

                    End If

                End If

                'Verificação pode não ser feita por já ter sido liberado item que possui algum problema, pois a senha de liberação é informada uma única vez
                'e vários itens podem ser liberados de acordo com um único pedido dela.
                If Me.Configuracao.ValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda Then

                    Dim valorUnitarioEfetivo = ItemVendaAtual.ValorUnitario - ValorDescontoUnitario
                    Dim licencaValida = True

                    Try

                        ' The 15-second timeout applies only to this call; the service reply text
                        ' is kept in Mensagem for the checks below.
                        WS.Timeout = 15000
                        Mensagem = WS.TestaVendaProduto(ItemVendaAtual.CodProdutos, ItemVendaAtual.Quantidade, valorUnitarioEfetivo, 0, Configuracao.CodEmpresas, 0, False, True, False, False, CodClientes, "", False, ItemVendaAtual.CodProdutosPrecosTipos, 0, "", "", "", False, "", "", True, False, 0, ItemVendaAtual.CodRegrasPromocoes, ItemVendaAtual.DescontoUnitarioSenhaLiberacao, ItemVendaAtual.CodProdutosKitPai)

                    Catch ex As Exception

                        ' When the service cannot be reached the operator decides. No restores the
                        ' timeout and returns before the item is added or the file is written. Yes
                        ' clears Mensagem and marks the result as unverified, so all checks below
                        ' are skipped and the item is saved.
                        Dim dsResp As DialogResult = MessageBox.Show(
                            "Sem comunicação com o ERP, não foi possível validar os descontos, deseja continuar a venda?",
                            "Confirmação",
                            MessageBoxButtons.YesNo,
                            MessageBoxIcon.Question)


                        If dsResp = MsgBoxResult.No Then
                            WS.Timeout = 9999999
                            Return String.Empty
                        Else
                            Mensagem = String.Empty
                            licencaValida = False
                        End If

                    End Try

                    ' Restores the long timeout on both the success path and the "continue" path.
                    WS.Timeout = 9999999

                    ' The new sale form instance only supplies size and position for the password
                    ' dialog and is passed to HabilitaForm on abort.
                    Dim me2 As New frmVenda

                    If licencaValida Then

                        ' Only these two reply texts lead to the password-release flow; any other
                        ' error text found by VerificaErro aborts the item below.
                        If InStr(Mensagem, "Erro: Preço do Produto Abaixo do Preço Mínimo!") <> 0 _
                        Or InStr(Mensagem, "Erro: Desconto no item maior que o permitido! Produto") <> 0 Then

                            Dim produtoLiberacao As New ProdutoLiberacao()

                            Dim listaLiberacao As New List(Of ProdutoLiberacao)
                            Dim msg As String = ""

                            produtoLiberacao.Cod = CodProdutos
                            produtoLiberacao.PrecoTabela = ItemVendaAtual.PrecoTabela
                            produtoLiberacao.PrecoVenda = ValorUnitario

                            listaLiberacao.Add(produtoLiberacao)

                            msg &= Mensagem & Environment.NewLine

                            ' Spreads the unit discount over the quantity, e.g. 1.0 / 2 = 0.5. A
                            ' zero quantity raises an exception here, which the outer handler
                            ' turns into the "Erro: Gravando Item" return.
                            ItemVendaAtual.DescontoUnitarioRateado = ValorDescontoUnitario / Quantidade

                            'valida
                            If Not String.IsNullOrEmpty(msg) Then

                                ' The modal dialog receives the product code, table price and
                                ' requested sale price, and the reply text prefixes its prompt.
                                Dim liberarForm As New frmSenhaLiberacao(msg & " informe a senha de liberação!", me2.Width, me2.Height, me2.Left, me2.Top, listaLiberacao)
                                liberarForm.ShowDialog()

                                If liberarForm.Liberado Then

                                    Try

                                        'Pegando o preço mínimo para gravar no desconto unitário, é obtido de validação do TestaVendaProduto
                                        'No rede, fica apenas a validação para liberar o desconto
                                        'No Standalone (Cliente principal), obtido o preço mínimo corrente
                                        WS.Timeout = 15000
                                        ' The minimum price is read late-bound from the service
                                        ' and compared with the table price, and the higher of the
                                        ' two becomes the floor. Example: minimum 12, table 10,
                                        ' unit 10.5, spread discount 0.5 gives 12 − 10.5 + 0.5 =
                                        ' 2.
                                        Dim PrecoMinimoObtido As Object
                                        PrecoMinimoObtido = WS.PegaPrecoMinimoProduto(ItemVendaAtual.CodProdutos, 0, Configuracao.CodEmpresas, 0, 0, ItemVendaAtual.CodProdutosPrecosTipos, ItemVendaAtual.CodProdutosKitPai)


                                        If PrecoMinimoObtido > ItemVendaAtual.PrecoTabela Then
                                            ItemVendaAtual.DescontoUnitarioSenhaLiberacao = Format(PrecoMinimoObtido - ItemVendaAtual.ValorUnitario + ItemVendaAtual.DescontoUnitarioRateado, "#,##0.000")
                                        Else
                                            ItemVendaAtual.DescontoUnitarioSenhaLiberacao = Format(ItemVendaAtual.PrecoTabela - ItemVendaAtual.ValorUnitario + ItemVendaAtual.DescontoUnitarioRateado, "#,##0.000")
                                        End If

                                        ' A floor below the effective price gives a negative
                                        ' value, which is clamped to 0, e.g. table 10, unit 10.5,
                                        ' spread 0 gives -0.5, which becomes 0.
                                        If ItemVendaAtual.DescontoUnitarioSenhaLiberacao < 0 Then
                                            ItemVendaAtual.DescontoUnitarioSenhaLiberacao = 0
                                        End If

                                    Catch ex As Exception
                                        ' If the minimum price cannot be fetched, only a message
                                        ' is shown. The item is still added, keeping whatever
                                        ' release discount value it already had.
                                        MessageBox.Show("Sem comunicação com o ERP, não foi possível finalizar a liberação.", "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try

                                    WS.Timeout = 9999999

                                Else
                                    ' A refused password re-enables the form and returns before
                                    ' the item is added, so the file keeps its previous contents.
                                    HabilitaForm(me2)
                                    Return "Não Liberado"
                                End If

                            End If
                        Else

                            ' Any other error reply found by VerificaErro is shown and aborts the
                            ' item in the same way.
                            If VerificaErro(Mensagem) <> "" Then
                                MessageBox.Show(Mensagem, "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                HabilitaForm(me2)
                                Return "Não Liberado"
                            End If

                        End If

                    End If

                End If

                ' Only new lines are appended here; merged lines were already replaced in place.
                Itens.Add(ItemVendaAtual)

            End If

            ' Persists the full list, including any rule changes made to other lines by
            ' AplicarRegras.
            Serializacao(Of ItemVenda).Serialize(Itens, Entidades.Enumerados.pathArquivo.ItemVenda)

            Return ""

        Catch ex As Exception
            ' Exceptions from any step, including deserialization and the web service when the
            ' operator chose to continue, end here without writing the file.
            Return "Erro: Gravando Item: " & ex.Message
        End Try

    End Function
    ''' <summary>
    ''' Servidor mode ignores campoChave and sends only table, field, key and SQL to the service.
    ''' The result is also left in Mensagem.
    ''' </summary>
    Public Function PegaCampo(ByVal Tabela As String, ByVal Campo As String, ByVal Chave As Integer, Optional SQL As String = "", Optional campoChave As String = "Cod") As String

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            Mensagem = WS.PegaCampo(Tabela, Campo, Chave, SQL)
        Else
            Mensagem = modiDB.PegaCampo(Tabela, Campo, Chave, "", SQL, campoChave)
        End If

        PegaCampo = Mensagem

    End Function

    ''' <summary>
    ''' Returns unsent NFC-e records as a DataSet: an empty one at first, the web service or query
    ''' result when that succeeds, or Nothing if the local query throws.
    ''' </summary>
    Public Function RetornaNFCePendentes() As DataSet

        RetornaNFCePendentes = New DataSet
        Dim CodTerminal As Integer = 0

        ' The terminal filter applies only when SAT is in use; otherwise CodTerminal stays 0 and
        ' every terminal of the company is included.
        If Configuracao.UsaSat Then
            CodTerminal = Configuracao.CodTerminal
        End If

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then

            RetornaNFCePendentes = WS.RetornaNFCePendentes(Configuracao.CodEmpresas, CodTerminal)

        Else

            Try

                Dim Query As String = " Select pre.cod, "
                Query += " pre.NumeroCupom as NumeroNota, "
                Query += " pre.Modelo, "
                Query += " pre.DataHoraFaturamento as DataEmissao, "
                Query += " pre.codClientes, "
                ' The customer name typed on the sale takes precedence, falling back to the
                ' registered customer description when it is null or empty.
                Query += " Case isnull(pre.DescricaoCliente,'') When '' Then cli.descricao Else isnull(pre.DescricaoCliente,'') End Cliente, "
                Query += " pre.ValorContabil "
                Query += " From TAB_PreVenda pre "
                Query += " INNER JOIN TAB_Clientes cli on cli.cod = pre.codClientes "
                ' A record is pending when it was never emitted or its contingency flag is 2. It
                ' must also not be integrated, have status 0 and have no send protocol.
                Query += " where (isnull(pre.Emitido,0) = 0 or isnull(pre.NFeContingencia,0) = 2 )"
                Query += " and pre.Integrado = 0 "
                Query += " and isnull(pre.Status,0) = 0 "

                ' With the F_NFE_MODELO_65 module active, models 65 and 59 are both listed;
                ' otherwise only model 65 is.
                If VerificarModuloAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.F_NFE_MODELO_65) Then
                    Query += " and (pre.Modelo = '65' or pre.Modelo = '59')"
                Else
                    Query += " and isnull(pre.Modelo,'') = '65' "
                End If

                If CodTerminal > 0 Then Query += " and pre.CodTerminal = " & CodTerminal

                Query += " and isnull(pre.NFeProtocoloEnvio,'') = '' "
                Query += " and pre.CodEmpresas = " & Me.Configuracao.CodEmpresas

                RetornaNFCePendentes = modiDB.ConsultaSQLDataSet(Query)

            Catch ex As Exception
                ' A failed local query returns Nothing rather than the empty DataSet created
                ' above.
                RetornaNFCePendentes = Nothing
            End Try

        End If

    End Function

    ''' <summary>
    ''' With no date filter only the 10 most recent emitted notes are returned, ordered by Cod
    ''' descending. Any date bound removes the TOP limit.
    ''' </summary>
    Public Function RetornaNFCeConsulta(Optional ByVal NumeroNota As Integer = 0, Optional DataInicio As String = "", Optional DataFim As String = "") As DataSet

        RetornaNFCeConsulta = New DataSet

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then

            RetornaNFCeConsulta = WS.RetornaNFCeConsulta(Configuracao.CodEmpresas, NumeroNota, DataInicio, DataFim)

        Else

            Try

                Dim Query As String = " Select "

                If DataInicio = "" And DataFim = "" Then
                    Query += " Top 10 "
                End If

                Query += " pre.cod, "
                ' Status 2 is reported as situation "C" and any other status as "N".
                Query += " CASE WHEN pre.status = 2 "
                Query += "    THEN 'C' "
                Query += "    ELSE 'N' "
                Query += " END Situacao, "
                Query += " pre.NumeroCupom as NumeroNota, "
                Query += " pre.DataHoraFaturamento as DataEmissao, "
                Query += " pre.codClientes, "
                Query += " Case isnull(pre.DescricaoCliente,'') When '' Then cli.descricao Else isnull(pre.DescricaoCliente,'') End Cliente, "
                Query += " pre.ValorContabil "
                Query += " From TAB_PreVenda pre "
                Query += " Inner Join TAB_Clientes cli on cli.cod = pre.codClientes "
                Query += " Where isnull(pre.Emitido,0) = 1 "
                Query += " and pre.CodEmpresas = " & Me.Configuracao.CodEmpresas

                If DataInicio <> "" Then
                    ' Dates are parsed as day/month/year (style 103); the start covers the day
                    ' from midnight and the end includes the day through 23:59:59. Embedded quotes
                    ' are doubled.
                    Query += " and pre.DataHoraFaturamento >= convert(datetime, '" & Replace(DataInicio, "'", "''") & " 00:00:00', 103) "
                End If

                If DataFim <> "" Then
                    Query += " and pre.DataHoraFaturamento <= convert(datetime, '" & Replace(DataFim, "'", "''") & " 23:59:59', 103) "
                End If

                ' A note number of 0 or less adds no number filter.
                If NumeroNota > 0 Then
                    Query += " and pre.NumeroCupom = " & NumeroNota
                End If

                Query += " Order By pre.Cod Desc "

                RetornaNFCeConsulta = modiDB.ConsultaSQLDataSet(Query)

            Catch ex As Exception
                RetornaNFCeConsulta = Nothing
            End Try

        End If

    End Function

    ''' <summary>
    ''' Always goes through the web service, whatever the network mode.
    ''' </summary>
    Public Function RetornaUltimaNotaCliente(codClientes As Integer) As DataSet

        Return WS.RetornaUltimaNotaCliente(codClientes, Configuracao.CodEmpresas)

    End Function

    ''' <summary>
    ''' Returns an empty string on success or the error text from the local update.
    ''' </summary>
    Public Function CancelaTefFormasPagamentoNFCe(cod As Integer, Optional idTransacaoCartao As String = "") As String

        Dim Resultado As String = String.Empty

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then

            Resultado = WS.CancelaTefFormasPagamentoNFCe(cod, idTransacaoCartao)

        Else

            Dim sqlUpdate As New StringBuilder

            ' Sets StatusTransacaoTef to 1 on the sale's titles whose payment form code is 3. With
            ' a transaction id, only the title carrying that id is changed.
            sqlUpdate.Append("UPDATE TAB_PreVendaTitulos SET StatusTransacaoTef = 1 " &
                             "WHERE CodFormasPagamento = 3 AND CodPreVenda = " & cod)

            If Not String.IsNullOrWhiteSpace(idTransacaoCartao) Then
                sqlUpdate.Append(String.Format(" AND IDTransacaoCartao = '{0}'", Replace(idTransacaoCartao, "'", "''")))
            End If

            Mensagem = modiDB.ExecutaSQLDBLocal(sqlUpdate.ToString)

            If VerificaErro(Mensagem) <> "" Then
                Resultado = Mensagem
            End If

        End If

        Return Resultado

    End Function

    ''' <summary>
    ''' Both paths map the same columns into ParcelasVenda. The local query uses isnull to default
    ''' every column except Data, and takes card flags from TAB_BandeirasCartao through a left join
    ''' so titles without a card still appear.
    ''' </summary>
    Public Function FormasPagamentoNFCe(ByVal cod As Integer) As List(Of ParcelasVenda)

        FormasPagamentoNFCe = New List(Of ParcelasVenda)

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then

            Dim ds As DataSet = WS.RetornaFormasPagamentoNFCe(cod)

            ' Only the first table of the service result is read; a Nothing result or empty table
            ' yields an empty list.
            If Not ds Is Nothing Then
                If ds.Tables(0).Rows.Count > 0 Then

                    For Each row As DataRow In ds.Tables(0).Rows

                        FormasPagamentoNFCe.Add(New ParcelasVenda() With {
                        .ChequeNumero = row("ChequeNumero"),
                        .CodBancos = row("CodBancos"),
                        .CodBandeirasCartao = row("CodBandeirasCartao"),
                        .CodFormasPagamento = row("CodFormasPagamento"),
                        .Data = row("Data"),
                        .DataTransacaoTef = row("DataTransacaoTef"),
                        .HoraTransacaoTef = row("HoraTransacaoTef"),
                        .IDTransacaoCartao = row("IDTransacaoCartao"),
                        .NSUCartao = row("NSUCartao"),
                        .UtilizaPos = row("UtilizaPos"),
                        .Valor = row("Valor"),
                        .DescricaoBandeiraCartao = row("DescricaoBandeiraCartao"),
                        .UtilizaTef = row("UtilizaTEF"),
                        .RedeAdquirente = row("RedeAdquirenteTEF"),
                        .StatusTransacaoTEF = row("StatusTransacaoTEF")
                    })

                    Next
                End If
            End If
        Else

            Dim Query As New StringBuilder
            Query.AppendLine(" SELECT isnull(pre.CodBancos, 0) as CodBancos, ")
            Query.AppendLine("    isnull(pre.CodFormasPagamento, 0) as CodFormasPagamento, ")
            Query.AppendLine("    isnull(pre.CodBandeirasCartao, 0) as CodBandeirasCartao, ")
            Query.AppendLine("    isnull(pre.ChequeNumero, '') as ChequeNumero, ")
            Query.AppendLine("    pre.Data, ")
            Query.AppendLine("    isnull(pre.Valor, 0.0) as Valor, ")
            Query.AppendLine("    isnull(pre.DataTransacaoTef, '') as DataTransacaoTef, ")
            Query.AppendLine("    isnull(pre.HoraTransacaoTef, '') as HoraTransacaoTef, ")
            Query.AppendLine("    isnull(pre.RedeAdquirenteTEF, '') as RedeAdquirenteTEF, ")
            Query.AppendLine("    isnull(pre.IDTransacaoCartao, '') as IDTransacaoCartao, ")
            Query.AppendLine("    isnull(pre.NSUCartao, '') as NSUCartao, ")
            Query.AppendLine("    isnull(bnd.Descricao, '') as DescricaoBandeiraCartao, ")
            Query.AppendLine("    isnull(bnd.UtilizaPos, 0) as UtilizaPos, ")
            Query.AppendLine("    isnull(bnd.UtilizaTEF, 0) as UtilizaTEF, ")
            Query.AppendLine("    isnull(pre.StatusTransacaoTef, 0) as StatusTransacaoTEF ")
            Query.AppendLine(" FROM TAB_PreVendaTitulos pre ")
            Query.AppendLine(" LEFT JOIN TAB_BandeirasCartao bnd on pre.CodBandeirasCartao = bnd.Cod ")
            Query.AppendLine(" WHERE pre.CodPreVenda = " & cod)

            Dim ds As DataTable = modiDB.GeraTabela(Query.ToString, "tab")

            For Each row As DataRow In ds.Rows

                FormasPagamentoNFCe.Add(New ParcelasVenda() With {
                    .ChequeNumero = row("ChequeNumero"),
                    .CodBancos = row("CodBancos"),
                    .CodBandeirasCartao = row("CodBandeirasCartao"),
                    .CodFormasPagamento = row("CodFormasPagamento"),
                    .Data = row("Data"),
                    .DataTransacaoTef = row("DataTransacaoTef"),
                    .HoraTransacaoTef = row("HoraTransacaoTef"),
                    .IDTransacaoCartao = row("IDTransacaoCartao"),
                    .NSUCartao = row("NSUCartao"),
                    .Valor = row("Valor"),
                    .DescricaoBandeiraCartao = row("DescricaoBandeiraCartao"),
                    .UtilizaTef = row("UtilizaTEF"),
                    .UtilizaPos = row("UtilizaPos"),
                    .RedeAdquirente = row("RedeAdquirenteTEF"),
                    .StatusTransacaoTEF = row("StatusTransacaoTEF")
                })

            Next

        End If

    End Function

    ''' <summary>
    ''' Locally, models 55 and 65 are first cancelled through MOD_NFCe31. Any result containing
    ''' "Erro" is returned before the cancellation is recorded. Other models go straight to
    ''' GravarCancelamentoNota.
    ''' </summary>
    Public Function CancelarNFCe(cod As Integer, motivo As String, Optional canceladoTransmitidoViaPDV As Boolean = False) As String

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then

            Return WS.CancelarNFCe(cod, motivo, canceladoTransmitidoViaPDV)

        Else

            Dim modelo As String = PegaCampo("TAB_PreVenda", "Modelo", cod, "", "Cod")

            If modelo = "55" OrElse modelo = "65" Then
                Dim novaNfe31 As New MOD_NFCe31()

                Dim resultado = novaNfe31.CancelarNFe(cod, motivo)

                If InStr(resultado, "Erro") <> 0 Then
                    Return resultado
                End If
            End If

            Return GravarCancelamentoNota(cod, motivo)

        End If

    End Function

    ''' <summary>
    ''' Locally, the note is generated into an NFe entity. Any error text is placed on
    ''' ErroRetornoPDV, and the entity is always returned as XML, so an error is reported inside the
    ''' XML rather than as a plain string.
    ''' </summary>
    Public Function TransmiteNFCePendente(codNotas As Integer, Optional reemprimir As Boolean = False, Optional enviaEmail As Boolean = False) As String

        Dim novoPaf As New MOD_PDV

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            Return WS.TransmiteNFCePendente(codNotas, reemprimir, enviaEmail)

        Else
            Dim novaNfe31 As New MOD_NFCe31

            Dim nfe As New NF_e.Entidade.NFe

            Mensagem = novaNfe31.GerarNFCe(nfe, codNotas, reemprimir, False)

            If InStr(Mensagem, "Erro") <> 0 Then
                nfe.ErroRetornoPDV = Mensagem
            End If

            Return NF_e.UtilNFe.Serializacao.ClasseParaXML(nfe)

        End If

    End Function

End Class
