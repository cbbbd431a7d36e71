Namespace Scripts_ERP
Partial Class SQLsNewDataBase

    ''' <summary>
    ''' The views of the ERP's model that its stock, order, weight and CRM readers query, over the
    ''' base tables: stock by product, lot and location (TAB_ProdutosEstoque with the product's
    ''' group), the open balances of orders and of future deliveries, the weights of the items'
    ''' lots, the stock types of the general settings and the CRM accounts (the clients). A view
    ''' reading another comes after it.
    ''' </summary>
    Private Function CarregaSQLNewDataBaseViewModelo() As List(Of Entidades.QuerySQL)
        Dim list As New List(Of Entidades.QuerySQL)
        Dim strSQL As String

        ' The stock rows with their product's group, keyed by product, group, company and stock type.
        Dim chaveEstoque As String = " est.CodProdutos, isnull(prod.CodProdutosGrupos, 0) as CodProdutosGrupos, est.CodEmpresas, isnull(est.TipoEstoque, 1) as TipoEstoque"
        Dim deEstoque As String = " from dbo.TAB_ProdutosEstoque est inner join dbo.TAB_Produtos prod on prod.Cod = est.CodProdutos "
        Dim agrupaEstoque As String = " group by est.CodProdutos, prod.CodProdutosGrupos, est.CodEmpresas, isnull(est.TipoEstoque, 1)"

        ' One row per product, company and stock type: the stock of its lots and clients summed.
        strSQL = " Create VIEW [dbo].[VIEW_ProdutosEstoque] as "
        strSQL &= " select" & chaveEstoque & ", "
        strSQL &= " sum(isnull(est.EstoqueAtual, 0)) as EstoqueAtual, max(isnull(est.Custo, 0)) as Custo, max(isnull(est.CustoMedio, 0)) as CustoMedio, "
        strSQL &= " max(isnull(est.EstoqueMinimo, 0)) as EstoqueMinimo, max(est.DataAquisicao) as DataUltimaCompra, "
        strSQL &= " max(isnull(est.CustoCotacaoLiquido, 0)) as CustoCotacaoLiquido, max(isnull(est.CustoBaseAVista, 0)) as CustoBaseAVista, max(est.LocalEstoque) as LocalEstoque "
        strSQL &= deEstoque & agrupaEstoque
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_ProdutosEstoqueLote] as "
        strSQL &= " select" & chaveEstoque & ", isnull(est.Lote, '') as Lote, "
        strSQL &= " sum(isnull(est.EstoqueAtual, 0)) as EstoqueAtual, max(isnull(est.Custo, 0)) as Custo, max(isnull(est.CustoMedio, 0)) as CustoMedio, "
        strSQL &= " max(isnull(est.CustoCotacaoLiquido, 0)) as CustoCotacaoLiquido, max(isnull(est.CustoBaseAVista, 0)) as CustoBaseAVista, max(est.LocalEstoque) as LocalEstoque "
        strSQL &= deEstoque & agrupaEstoque & ", isnull(est.Lote, '') "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_ProdutosEstoqueLocalEstoque] as "
        strSQL &= " select distinct" & chaveEstoque & ", est.LocalEstoque " & deEstoque
        strSQL &= " where isnull(est.LocalEstoque, '') <> '' "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' Each item of an open order ('N') whose status counts in the available stock: what is not
        ' yet delivered (sales, Tipo 'V') or received (purchases, 'C').
        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoPedidos] as "
        strSQL &= " select it.Cod as CodPedidosItens, isnull(ped.CodEmpresas, 0) as CodEmpresas, isnull(it.CodProdutos, 0) as CodProdutos, isnull(ped.CodClientes, 0) as CodClientes, "
        strSQL &= " isnull(it.Quantidade, 0) - isnull(it.QuantidadeEntregue, 0) as Quantidade, ped.Data as DataEmissao, ped.Tipo "
        strSQL &= " from dbo.TAB_PedidosItens it "
        strSQL &= " inner join dbo.TAB_Pedidos ped on ped.Cod = it.CodPedidos "
        strSQL &= " inner join dbo.TAB_PedidosStatus st on st.Cod = ped.Status "
        strSQL &= " where ped.Situacao = 'N' and st.Disponivel = 1 and ped.Status <> 2 "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoPedidosVenda] as "
        strSQL &= " select CodPedidosItens, CodEmpresas, CodProdutos, CodClientes, Quantidade, DataEmissao from dbo.VIEW_EstoqueDisponivelSaldoPedidos where Tipo = 'V' "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoPedidosCompra] as "
        strSQL &= " select CodPedidosItens, CodEmpresas, CodProdutos, Quantidade from dbo.VIEW_EstoqueDisponivelSaldoPedidos where Tipo = 'C' "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' The balance of future deliveries of invoices in force: sold (Tipo 1) or bought (0), less
        ' their returns, less what was shipped less the shipments returned.
        Dim saldoFutura As String = " sum(isnull(vf.QuantidadeFutura, 0) - isnull(vf.DevolucaoFutura, 0) - isnull(vf.RemessaFutura, 0) + isnull(vf.DevolucaoRemessaFutura, 0)) as Quantidade "
        Dim futura As String = " from dbo.TAB_ProdutosVendaCompraFutura vf inner join dbo.TAB_Notas nt on nt.Cod = vf.CodNotas where vf.Situacao = 'N' and vf.Tipo = "

        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoVendaEntregaFutura] as "
        strSQL &= " select nt.CodEmpresas, isnull(vf.CodProdutos, 0) as CodProdutos, " & saldoFutura & futura & "1 group by nt.CodEmpresas, vf.CodProdutos "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaClientes] as "
        strSQL &= " select nt.CodEmpresas, isnull(vf.CodProdutos, 0) as CodProdutos, nt.CodClientes, " & saldoFutura & ", nt.DataEmissao "
        strSQL &= futura & "1 group by nt.CodEmpresas, vf.CodProdutos, nt.CodClientes, nt.DataEmissao "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoCompraEntregaFutura] as "
        strSQL &= " select nt.CodEmpresas, isnull(vf.CodProdutos, 0) as CodProdutos, " & saldoFutura & futura & "0 group by nt.CodEmpresas, vf.CodProdutos "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' An item's weights are those of its lots' details (TAB_ProdutosLotesDetalhes) times the
        ' quantity of each lot, by the company of the details.
        strSQL = " Create VIEW [dbo].[VIEW_NotasItensPesos] as "
        strSQL &= " select it.CodProdutos, it.Cod as CodNotasItens, isnull(det.CodEmpresas, 0) as CodEmpresas, "
        strSQL &= " sum(lt.Quantidade * isnull(det.PesoBruto, 0)) as PesoBruto, sum(lt.Quantidade * isnull(det.PesoLiquido, 0)) as PesoLiquido "
        strSQL &= " from dbo.TAB_NotasItens it "
        strSQL &= " inner join dbo.TAB_NotasItensLote lt on lt.CodNotasItens = it.Cod "
        strSQL &= " inner join dbo.TAB_ProdutosLotesDetalhes det on det.CodProdutos = it.CodProdutos and det.Lote = lt.Lote "
        strSQL &= " group by it.CodProdutos, it.Cod, det.CodEmpresas "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_PedidosItensPesos] as "
        strSQL &= " select sum(isnull(lt.Quantidade, 0) * isnull(det.PesoBruto, 0)) as PesoBruto, sum(isnull(lt.Quantidade, 0) * isnull(det.PesoLiquido, 0)) as PesoLiquido, "
        strSQL &= " isnull(det.CodEmpresas, 0) as CodEmpresas, it.Cod as CodPedidosItens, it.CodProdutos "
        strSQL &= " from dbo.TAB_PedidosItens it "
        strSQL &= " inner join dbo.TAB_PedidosItensLote lt on lt.CodPedidosItens = it.Cod "
        strSQL &= " inner join dbo.TAB_ProdutosLotesDetalhes det on det.CodProdutos = it.CodProdutos and det.Lote = lt.Lote "
        strSQL &= " group by it.CodProdutos, it.Cod, det.CodEmpresas "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_PedidoItemSaldo] as "
        strSQL &= " select it.Cod, isnull(it.CodPedidos, 0) as CodPedidos, isnull(it.CodProdutos, 0) as CodProdutos, isnull(it.Quantidade, 0) as Quantidade, "
        strSQL &= " isnull(it.QuantidadeEntregue, 0) as QuantidadeEntregue, isnull(it.Quantidade, 0) - isnull(it.QuantidadeEntregue, 0) as Saldo "
        strSQL &= " from dbo.TAB_PedidosItens it "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' The stock types 1 to 15 named in the general settings (TipoEstoqueN), whether each keeps
        ' its stock per client (TipoEstoqueNCli) and per lot or grid cell.
        Dim tipos As String = "", clientes As String = "", gradeLote As String = ""
        For i As Integer = 1 To 15
            Dim uniao As String = If(i > 1, " union all ", "")
            Dim deTipo As String = " from dbo.TAB_ConfiguradorGeral where isnull(TipoEstoque" & i & ", '') <> '' "
            tipos &= uniao & " select " & i & " as Cod, TipoEstoque" & i & " as Descricao" & deTipo
            clientes &= uniao & " select " & i & " as TipoEstoque, isnull(TipoEstoque" & i & "Cli, 'N') as ControlaCliente" & deTipo
            gradeLote &= uniao & " select " & i & " as TipoEstoque, convert(int, isnull(TipoEstoque" & i & "ControlarGradeLote, 0)) as ControlarGradeLote" & deTipo
        Next
        list.Add(New Entidades.QuerySQL With {.Query = " Create VIEW [dbo].[VIEW_TiposEstoque] as " & tipos})
        list.Add(New Entidades.QuerySQL With {.Query = " Create VIEW [dbo].[VIEW_TipoEstoqueControlarCliente] as " & clientes})
        list.Add(New Entidades.QuerySQL With {.Query = " Create VIEW [dbo].[VIEW_TipoEstoqueControlarGradeLote] as " & gradeLote})

        ' The CRM's accounts are the clients (an activity's CodContas is a CodClientes).
        strSQL = " Create VIEW [crm].[V_Contas] as "
        strSQL &= " select cli.Cod, isnull(cli.Ativo, 0) as Ativo, cli.Descricao from dbo.TAB_Clientes cli "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        Return list
    End Function

End Class
End Namespace
