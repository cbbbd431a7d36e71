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
        ' Each entry holds one Create VIEW statement, and the list keeps the order in which they
        ' are added. So VIEW_EstoqueDisponivelSaldoPedidos is added before the Venda and Compra
        ' views that select from it.
        Dim list As New List(Of Entidades.QuerySQL)
        ' Every view's text starts with a plain assignment, not &=, so the previous view's text is
        ' dropped. If that first line became &=, two Create VIEW statements would be joined into
        ' one query.
        Dim strSQL As String

        ' The stock rows with their product's group, keyed by product, group, company and stock type.
        Dim chaveEstoque As String = " est.CodProdutos, isnull(prod.CodProdutosGrupos, 0) as CodProdutosGrupos, est.CodEmpresas, isnull(est.TipoEstoque, 1) as TipoEstoque"
        ' The inner join to TAB_Produtos drops stock rows whose product has no row there. The
        ' fragments begin and end with spaces because they are concatenated straight after the
        ' select list.
        Dim deEstoque As String = " from dbo.TAB_ProdutosEstoque est inner join dbo.TAB_Produtos prod on prod.Cod = est.CodProdutos "
        ' The group by must match every non-aggregated column of chaveEstoque. Grouping on
        ' isnull(est.TipoEstoque, 1) merges NULL and 1. For example, rows of one product and
        ' company with TipoEstoque NULL and 1 become a single row of type 1.
        Dim agrupaEstoque As String = " group by est.CodProdutos, prod.CodProdutosGrupos, est.CodEmpresas, isnull(est.TipoEstoque, 1)"

        ' One row per product, company and stock type: the stock of its lots and clients summed.
        strSQL = " Create VIEW [dbo].[VIEW_ProdutosEstoque] as "
        ' chaveEstoque starts with a space, so "select" joined to it reads "select
        ' est.CodProdutos".
        strSQL &= " select" & chaveEstoque & ", "
        ' Stock is summed while the costs take the largest value across the grouped rows, not an
        ' average. For example, a lot of 10 at cost 5 and a lot of 4 at cost 6 give EstoqueAtual
        ' 14 and Custo 6.
        strSQL &= " sum(isnull(est.EstoqueAtual, 0)) as EstoqueAtual, max(isnull(est.Custo, 0)) as Custo, max(isnull(est.CustoMedio, 0)) as CustoMedio, "
        ' max skips NULLs, so DataUltimaCompra is NULL only when no grouped row has an acquisition
        ' date.
        strSQL &= " max(isnull(est.EstoqueMinimo, 0)) as EstoqueMinimo, max(est.DataAquisicao) as DataUltimaCompra, "
        ' max on a text column picks one location string, the highest in the column's collation,
        ' not a list of all locations.
        strSQL &= " max(isnull(est.CustoCotacaoLiquido, 0)) as CustoCotacaoLiquido, max(isnull(est.CustoBaseAVista, 0)) as CustoBaseAVista, max(est.LocalEstoque) as LocalEstoque "
        strSQL &= deEstoque & agrupaEstoque
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_ProdutosEstoqueLote] as "
        ' isnull(est.Lote, '') puts a NULL lot and an empty lot into the same row.
        strSQL &= " select" & chaveEstoque & ", isnull(est.Lote, '') as Lote, "
        strSQL &= " sum(isnull(est.EstoqueAtual, 0)) as EstoqueAtual, max(isnull(est.Custo, 0)) as Custo, max(isnull(est.CustoMedio, 0)) as CustoMedio, "
        strSQL &= " max(isnull(est.CustoCotacaoLiquido, 0)) as CustoCotacaoLiquido, max(isnull(est.CustoBaseAVista, 0)) as CustoBaseAVista, max(est.LocalEstoque) as LocalEstoque "
        ' The lot term is appended to the shared group by with the same isnull expression as the
        ' select list, as the grouping rules require.
        strSQL &= deEstoque & agrupaEstoque & ", isnull(est.Lote, '') "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_ProdutosEstoqueLocalEstoque] as "
        ' distinct with no aggregate gives one row per product, group, company, stock type and
        ' location.
        strSQL &= " select distinct" & chaveEstoque & ", est.LocalEstoque " & deEstoque
        ' NULL and empty locations are both left out, because isnull turns NULL into '' before the
        ' comparison.
        strSQL &= " where isnull(est.LocalEstoque, '') <> '' "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' Each item of an open order ('N') whose status counts in the available stock: what is not
        ' yet delivered (sales, Tipo 'V') or received (purchases, 'C').
        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoPedidos] as "
        ' CodEmpresas, CodProdutos and CodClientes become 0 when the order or item leaves them
        ' NULL.
        strSQL &= " select it.Cod as CodPedidosItens, isnull(ped.CodEmpresas, 0) as CodEmpresas, isnull(it.CodProdutos, 0) as CodProdutos, isnull(ped.CodClientes, 0) as CodClientes, "
        ' The open balance is ordered less delivered, with no floor. For example, 10 ordered with
        ' 3 delivered gives 7, and 10 with 12 delivered gives -2.
        strSQL &= " isnull(it.Quantidade, 0) - isnull(it.QuantidadeEntregue, 0) as Quantidade, ped.Data as DataEmissao, ped.Tipo "
        strSQL &= " from dbo.TAB_PedidosItens it "
        strSQL &= " inner join dbo.TAB_Pedidos ped on ped.Cod = it.CodPedidos "
        ' The inner join to TAB_PedidosStatus drops orders whose Status has no row there.
        strSQL &= " inner join dbo.TAB_PedidosStatus st on st.Cod = ped.Status "
        ' Status 2 is left out even when its Disponivel flag is 1.
        strSQL &= " where ped.Situacao = 'N' and st.Disponivel = 1 and ped.Status <> 2 "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoPedidosVenda] as "
        ' The sales balance keeps the client and the issue date, so a reader can filter by them.
        strSQL &= " select CodPedidosItens, CodEmpresas, CodProdutos, CodClientes, Quantidade, DataEmissao from dbo.VIEW_EstoqueDisponivelSaldoPedidos where Tipo = 'V' "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoPedidosCompra] as "
        ' The purchase balance keeps only the item, company, product and quantity.
        strSQL &= " select CodPedidosItens, CodEmpresas, CodProdutos, Quantidade from dbo.VIEW_EstoqueDisponivelSaldoPedidos where Tipo = 'C' "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' The balance of future deliveries of invoices in force: sold (Tipo 1) or bought (0), less
        ' their returns, less what was shipped less the shipments returned.
        Dim saldoFutura As String = " sum(isnull(vf.QuantidadeFutura, 0) - isnull(vf.DevolucaoFutura, 0) - isnull(vf.RemessaFutura, 0) + isnull(vf.DevolucaoRemessaFutura, 0)) as Quantidade "
        ' futura ends with "vf.Tipo = ", so each use appends the literal 1 or 0 and then its group
        ' by. For example, futura & "1 group by ..." reads "vf.Tipo = 1 group by ...". The
        ' saldoFutura sum: 100 future, 10 returned, 60 shipped and 5 shipments returned give 100 -
        ' 10 - 60 + 5 = 35.
        Dim futura As String = " from dbo.TAB_ProdutosVendaCompraFutura vf inner join dbo.TAB_Notas nt on nt.Cod = vf.CodNotas where vf.Situacao = 'N' and vf.Tipo = "

        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoVendaEntregaFutura] as "
        ' The group by uses vf.CodProdutos while the select shows isnull(vf.CodProdutos, 0), so
        ' rows with a NULL product are summed together and appear as product 0.
        strSQL &= " select nt.CodEmpresas, isnull(vf.CodProdutos, 0) as CodProdutos, " & saldoFutura & futura & "1 group by nt.CodEmpresas, vf.CodProdutos "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaClientes] as "
        ' Adding the client and the note's issue date to the key splits the balance per client and
        ' day. The date follows the sum, so a comma joins them.
        strSQL &= " select nt.CodEmpresas, isnull(vf.CodProdutos, 0) as CodProdutos, nt.CodClientes, " & saldoFutura & ", nt.DataEmissao "
        ' The group by lists the same four keys as the select; dropping one would make the view
        ' invalid.
        strSQL &= futura & "1 group by nt.CodEmpresas, vf.CodProdutos, nt.CodClientes, nt.DataEmissao "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_EstoqueDisponivelSaldoCompraEntregaFutura] as "
        ' The same balance with Tipo 0 gives the future receipts of purchases.
        strSQL &= " select nt.CodEmpresas, isnull(vf.CodProdutos, 0) as CodProdutos, " & saldoFutura & futura & "0 group by nt.CodEmpresas, vf.CodProdutos "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' An item's weights are those of its lots' details (TAB_ProdutosLotesDetalhes) times the
        ' quantity of each lot, by the company of the details.
        strSQL = " Create VIEW [dbo].[VIEW_NotasItensPesos] as "
        ' Both joins are inner, so items without lot rows, and lots without a details row, give no
        ' weight row. When details for the same product and lot exist in several companies, the
        ' item gets one row per company.
        strSQL &= " select it.CodProdutos, it.Cod as CodNotasItens, isnull(det.CodEmpresas, 0) as CodEmpresas, "
        ' Each lot adds its quantity times the unit weight. For example, a lot of 4 with PesoBruto
        ' 2.5 adds 10 to PesoBruto. sum skips NULL products.
        strSQL &= " sum(lt.Quantidade * isnull(det.PesoBruto, 0)) as PesoBruto, sum(lt.Quantidade * isnull(det.PesoLiquido, 0)) as PesoLiquido "
        strSQL &= " from dbo.TAB_NotasItens it "
        strSQL &= " inner join dbo.TAB_NotasItensLote lt on lt.CodNotasItens = it.Cod "
        strSQL &= " inner join dbo.TAB_ProdutosLotesDetalhes det on det.CodProdutos = it.CodProdutos and det.Lote = lt.Lote "
        strSQL &= " group by it.CodProdutos, it.Cod, det.CodEmpresas "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_PedidosItensPesos] as "
        ' The same computation over order items and their lots. Here a NULL lot quantity counts as
        ' 0.
        strSQL &= " select sum(isnull(lt.Quantidade, 0) * isnull(det.PesoBruto, 0)) as PesoBruto, sum(isnull(lt.Quantidade, 0) * isnull(det.PesoLiquido, 0)) as PesoLiquido, "
        strSQL &= " isnull(det.CodEmpresas, 0) as CodEmpresas, it.Cod as CodPedidosItens, it.CodProdutos "
        strSQL &= " from dbo.TAB_PedidosItens it "
        strSQL &= " inner join dbo.TAB_PedidosItensLote lt on lt.CodPedidosItens = it.Cod "
        strSQL &= " inner join dbo.TAB_ProdutosLotesDetalhes det on det.CodProdutos = it.CodProdutos and det.Lote = lt.Lote "
        strSQL &= " group by it.CodProdutos, it.Cod, det.CodEmpresas "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        strSQL = " Create VIEW [dbo].[VIEW_PedidoItemSaldo] as "
        ' The view has no where clause, so every order item appears, whatever the order's
        ' situation or status.
        strSQL &= " select it.Cod, isnull(it.CodPedidos, 0) as CodPedidos, isnull(it.CodProdutos, 0) as CodProdutos, isnull(it.Quantidade, 0) as Quantidade, "
        ' Saldo is the unbounded difference, as in VIEW_EstoqueDisponivelSaldoPedidos.
        strSQL &= " isnull(it.QuantidadeEntregue, 0) as QuantidadeEntregue, isnull(it.Quantidade, 0) - isnull(it.QuantidadeEntregue, 0) as Saldo "
        strSQL &= " from dbo.TAB_PedidosItens it "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' The stock types 1 to 15 named in the general settings (TipoEstoqueN) with their kind
        ' (TipoEstoqueNTipo, 0 when unset), whether each keeps its stock per client (TipoEstoqueNCli)
        ' and per lot or grid cell.
        Dim tipos As String = "", clientes As String = "", gradeLote As String = ""
        ' Each of the 15 passes adds one branch to each of the three unions. A branch gives a row
        ' per settings row whose TipoEstoqueN name is not empty, so the three views list the same
        ' types.
        For i As Integer = 1 To 15
            ' The first branch has no " union all " before it, so the view text starts with a
            ' select.
            Dim uniao As String = If(i > 1, " union all ", "")
            Dim deTipo As String = " from dbo.TAB_ConfiguradorGeral where isnull(TipoEstoque" & i & ", '') <> '' "
            ' For i = 3 the branch reads " select 3 as Cod, TipoEstoque3 as Descricao,
            ' isnull(TipoEstoque3Tipo, 0) as TipoEstoqueTipo from dbo.TAB_ConfiguradorGeral where
            ' isnull(TipoEstoque3, '') <> '' ".
            tipos &= uniao & " select " & i & " as Cod, TipoEstoque" & i & " as Descricao, isnull(TipoEstoque" & i & "Tipo, 0) as TipoEstoqueTipo" & deTipo
            ' A type whose Cli column is NULL is reported as 'N'.
            clientes &= uniao & " select " & i & " as TipoEstoque, isnull(TipoEstoque" & i & "Cli, 'N') as ControlaCliente" & deTipo
            ' The flag is converted to int, with 0 for NULL, so all 15 branches return the same
            ' type.
            gradeLote &= uniao & " select " & i & " as TipoEstoque, convert(int, isnull(TipoEstoque" & i & "ControlarGradeLote, 0)) as ControlarGradeLote" & deTipo
        Next
        ' The three views are added only after the loop, once all 15 branches are joined.
        list.Add(New Entidades.QuerySQL With {.Query = " Create VIEW [dbo].[VIEW_TiposEstoque] as " & tipos})
        list.Add(New Entidades.QuerySQL With {.Query = " Create VIEW [dbo].[VIEW_TipoEstoqueControlarCliente] as " & clientes})
        list.Add(New Entidades.QuerySQL With {.Query = " Create VIEW [dbo].[VIEW_TipoEstoqueControlarGradeLote] as " & gradeLote})

        ' The CRM's accounts are the clients (an activity's CodContas is a CodClientes).
        strSQL = " Create VIEW [crm].[V_Contas] as "
        ' Every client is listed, with no filter, and Ativo is 0 when NULL.
        strSQL &= " select cli.Cod, isnull(cli.Ativo, 0) as Ativo, cli.Descricao from dbo.TAB_Clientes cli "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' Sell-out: per client, product, salesperson and issue date, the quantities of the notes in
        ' force sold to the client (Compras) and returned (Devolucoes), their difference
        ' (QuantidadeVendas), and the stock the client last reported for the product
        ' (sellout.TAB_ProdutosEstoqueClientes) with its date.
        strSQL = " Create VIEW [sellout].[View_ProdutosEstoqueClientes] as "
        ' EstoqueInformado and DataEstoque are NULL when the client has never reported stock for
        ' the product, because that join is a left join.
        strSQL &= " select v.CodClientes, v.CodProdutos, v.CodVendedor, v.DataEmissao, v.Compras, v.Devolucoes, est.Quantidade as EstoqueInformado, "
        ' For example, 50 sold and 8 returned on the same day give QuantidadeVendas 42.
        strSQL &= " v.Compras - v.Devolucoes as QuantidadeVendas, prod.Descricao as Produto, cli.Descricao as Cliente, cid.Descricao as Cidade, "
        strSQL &= " cli.CodClientesCategoria, prod.CodProdutosGrupos, gr.Descricao as ProdutosGrupos, fun.Descricao as Vendedor, est.DataCriacao as DataEstoque "
        ' The derived table v sums the items per client, product, salesperson (0 when none) and
        ' issue date, before any join can repeat rows.
        strSQL &= " from (select nt.CodClientes, it.CodProdutos, isnull(nt.CodVendedor, 0) as CodVendedor, nt.DataEmissao, "
        ' A nature flagged both as sale and as return counts the same quantity in Compras and in
        ' Devolucoes.
        strSQL &= "   sum(case when nat.VendaMercadorias = 1 then isnull(it.QuantidadeLiquida, 0) else 0 end) as Compras, "
        strSQL &= "   sum(case when nat.DevolucaoNotaOrigem = 1 then isnull(it.QuantidadeLiquida, 0) else 0 end) as Devolucoes "
        strSQL &= "   from dbo.TAB_Notas nt "
        strSQL &= "   inner join dbo.TAB_NotasItens it on it.CodNotas = nt.Cod "
        strSQL &= "   inner join dbo.TAB_NaturezaOperacao nat on nat.Cod = nt.CodNaturezaOperacao "
        ' Only notes in force ('N') with a sale or return nature are read. Items of any other
        ' nature would add 0 to both sums, so they are left out here.
        strSQL &= "   where nt.Situacao = 'N' and (nat.VendaMercadorias = 1 or nat.DevolucaoNotaOrigem = 1) "
        strSQL &= "   group by nt.CodClientes, it.CodProdutos, isnull(nt.CodVendedor, 0), nt.DataEmissao) v "
        ' The inner joins drop rows whose client or product has no row. The left joins below keep
        ' rows with no group, city or salesperson.
        strSQL &= " inner join dbo.TAB_Clientes cli on cli.Cod = v.CodClientes "
        strSQL &= " inner join dbo.TAB_Produtos prod on prod.Cod = v.CodProdutos "
        strSQL &= " left join dbo.TAB_ProdutosGrupos gr on gr.Cod = prod.CodProdutosGrupos "
        strSQL &= " left join dbo.TAB_Cidades cid on cid.Cod = cli.CodCidades "
        strSQL &= " left join dbo.TAB_Funcionarios fun on fun.Cod = v.CodVendedor "
        ' The subquery picks a single report: the latest DataCriacao, with the highest Cod
        ' breaking ties. So at most one stock row joins and sales rows are not repeated.
        strSQL &= " left join sellout.TAB_ProdutosEstoqueClientes est on est.Cod = (select top 1 e.Cod from sellout.TAB_ProdutosEstoqueClientes e "
        ' The report matches only on client and product, not on the sale date. So every date row
        ' of a pair shows the same, most recent, reported stock.
        strSQL &= "   where e.CodClientes = v.CodClientes and e.CodProdutos = v.CodProdutos order by e.DataCriacao desc, e.Cod desc) "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        Return list
    End Function

    ''' <summary>
    ''' The views the agrochemical makers' feeds read for the clients the feeds' classes do not serve
    ''' (014 ImplantaController and ViewSyngenta_BridController): the rows and columns of the maker
    ''' class's query for the same route (014 Integracoes/Implanta), over every reseller and date,
    ''' with the columns the controllers filter on (codi_rev and data_filtro, data_ven or date_pro).
    ''' A maker's products are those of the suppliers configured for its kind
    ''' (TAB_ConfiguracaoIntegracaoFornecedoresViews.Tipo: 1 Corteva, 2 Basf, 8 Syngenta).
    ''' </summary>
    Private Function CarregaSQLNewDataBaseViewFornecedores() As List(Of Entidades.QuerySQL)
        ' corteva_PRODUCTSTOCK reads dbo.VIEW_EstoqueDisponivelSaldoVendaEntregaFutura, a view
        ' created by CarregaSQLNewDataBaseViewModelo. SQL Server will not create a view over a
        ' missing object, so that list must be run first.
        Dim list As New List(Of Entidades.QuerySQL)
        Dim strSQL As String

        ' The maker's products, each with one supplier code, as the feeds' CTE_ProdutosFornecedores.
        Dim produtosFornecedor = Function(tipo As Integer) " ProdutosFornecedores as (select pf.CodProdutos, max(pf.CodClientes) as CodClientes from dbo.TAB_ProdutosFornecedores pf " &
            " inner join dbo.TAB_ConfiguracaoIntegracaoFornecedoresViews cf on pf.CodClientes = cf.CodClientes where cf.Tipo = " & tipo & " group by pf.CodProdutos) "

        ' Every day from 1 January 2013 to the day before today, as the feeds' CTE_Datas, counted
        ' by five digits (days 0 to 99999): a view takes no MAXRECURSION hint for a recursive count.
        Dim digitos As String = "(select 0 as n"
        ' Together with the first select, the loop builds a derived table of ten rows, n = 0 to 9.
        For i As Integer = 1 To 9
            digitos &= " union all select " & i
        Next
        digitos &= ")"
        ' Five cross-joined copies of the digits give 100000 combinations, each a distinct day
        ' offset. d1 holds the units and d5 the ten-thousands. For example, d1 = 3, d3 = 1 and the
        ' rest 0 give the 103rd day after the start.
        Dim datas As String = " Datas as (select DataAtual from (select dateadd(day, d1.n + d2.n * 10 + d3.n * 100 + d4.n * 1000 + d5.n * 10000, convert(date, '01/01/2013')) as DataAtual "
        datas &= " from " & digitos & " d1 cross join " & digitos & " d2 cross join " & digitos & " d3 cross join " & digitos & " d4 cross join " & digitos & " d5) dias "
        ' A day is kept only when the day after it begins before now, so only finished days are
        ' listed. For example, at noon yesterday is kept, since its next day began at midnight,
        ' while today is not.
        datas &= " where dateadd(day, 1, DataAtual) < CURRENT_TIMESTAMP) "

        ' The balance (or average cost) of a lot of a product in a company (stock type 1) at a time:
        ' of the latest Kardex row dated within the limit (0 before the first).
        Dim saldoKardex = Function(coluna As String, lote As String, limite As String) " isnull((select top 1 k1." & coluna & " from dbo.TAB_Kardex k1 where k1.CodProdutos = kar.CodProdutos " &
            " and k1.Lote = " & lote & " and k1.CodEmpresas = kar.CodEmpresas and k1.TipoEstoque = 1 and k1.Data " & limite & " order by k1.Cod desc, k1.Data desc), 0) "

        ' The sale date: the note's original issue date when it has one, else its issue date.
        Dim dataVenda As String = " isnull(nt.DataEmissaoOriginal, nt.DataEmissao) "
        ' The subquery has no order by, so a product with several barcodes returns one of them.
        ' The result is cut to 14 characters and is NULL when there is none. The trailing comma
        ' and alias let the text be spliced into a select list.
        Dim codigoBarras As String = " convert(varchar(14), (select top 1 br.CodigoBarra from dbo.TAB_ProdutosCodigoBarra br where br.CodProdutos = prod.Cod)) as barr_pro, "
        ' The CPF is used when it is not empty; otherwise the CNPJ, which itself may be NULL.
        Dim documento As String = " case isnull(cli.CPF, '') when '' then cli.CNPJ else cli.CPF end "
        ' The state registration falls back to the client's first row in TAB_ClientesInscricoes,
        ' then to 'ISENTO'. The text ends with its alias and a comma.
        Dim inscricao As String = " convert(varchar(20), case when isnull(cli.InscricaoEstadual, '') <> '' then cli.InscricaoEstadual " &
            " else isnull((select top 1 Inscricao from dbo.TAB_ClientesInscricoes where CodClientes = cli.Cod), 'ISENTO') end) as insc_cli, "
        ' telefone(True) reads phones whose CodTelefonesTipos is 3, and telefone(False) reads any
        ' other type. The number goes through dbo.FUN_SomenteNumeros. nullif turns an empty result
        ' into NULL, so it and a missing phone both give 'NAOINFORMADO'.
        Dim telefone = Function(celular As Boolean) " convert(varchar(15), isnull(nullif((select top 1 dbo.FUN_SomenteNumeros(fone.Descricao) from dbo.TAB_Telefones fone " &
            " where fone.CodCadastro = cli.Cod and fone.Tabela = 'TAB_Clientes' and fone.CodTelefonesTipos " & If(celular, "=", "<>") & " 3), ''), 'NAOINFORMADO')) "
        ' Only an empty result from dbo.FUN_EmailCliente becomes 'NAO_CADASTRADO'. A NULL result
        ' fails the comparison and is returned as NULL.
        Dim email As String = " convert(varchar(70), case when dbo.FUN_EmailCliente(cli.Cod, 2) = '' then 'NAO_CADASTRADO' else dbo.FUN_EmailCliente(cli.Cod, 2) end) as emai_cli, "
        ' The flag is 'S' when the group's description contains "semente" (whether letter case
        ' matters depends on the collation) or its Classificacao is 2; otherwise it is 'D'.
        Dim semente As String = " convert(varchar(1), case when grp.Descricao like '%semente%' or grp.Classificacao = 2 then 'S' else 'D' end) as fsem_pro "

        ' The available quantity of a product in a company, as the feeds' CTE_Disponivel: its own
        ' stock, less the open service orders, the pre-sales that count in the available stock, the
        ' sales orders not invoiced (plus their returns) and the balance of future deliveries.
        Dim disponivel As String = " (isnull((select sum(est1.EstoqueAtual) from dbo.TAB_ProdutosEstoque est1 where est1.CodProdutos = kar.CodProdutos and est1.CodEmpresas = kar.CodEmpresas and est1.TipoEstoque = 1), 0) "
        ' Service-order products are subtracted unless their group's Familia is '09' or the order
        ' is cancelled ('C'). They are subtracted only for statuses flagged
        ' AtualizaEstoqueDisponivel. The inner join to the groups skips products with no group.
        disponivel &= " - isnull((select sum(itn1.Quantidade) from dbo.TAB_OrdensServicosNewProdutos itn1 inner join dbo.TAB_OrdensServicosNew osn1 on itn1.CodOrdensServicosNew = osn1.Cod "
        disponivel &= "   inner join dbo.TAB_Produtos prod1 on prod1.Cod = itn1.CodProdutos inner join dbo.TAB_ProdutosGrupos grup1 on grup1.Cod = prod1.CodProdutosGrupos "
        disponivel &= "   where isnull(grup1.Familia, '') <> '09' and itn1.CodProdutos = kar.CodProdutos and not osn1.Situacao = 'C' and osn1.CodEmpresas = kar.CodEmpresas "
        disponivel &= "   and osn1.CodOrdensServicosNewStatus in (select Cod from dbo.TAB_OrdensServicosNewStatus where AtualizaEstoqueDisponivel = 1)), 0) "
        ' Pre-sale items use their own company when it is set and not 0; otherwise they use the
        ' pre-sale's company.
        disponivel &= " - isnull((select sum(it1.Quantidade) from dbo.TAB_PreVendaItens it1 inner join dbo.TAB_PreVenda pv1 on it1.CodPreVenda = pv1.Cod "
        disponivel &= "   where it1.CodProdutos = kar.CodProdutos and pv1.Status in (select Cod from dbo.TAB_PreVendaConfiguradorStatus where Disponivel = 1) "
        disponivel &= "   and isnull(nullif(it1.CodEmpresas, 0), pv1.CodEmpresas) = kar.CodEmpresas and pv1.Situacao = 'N'), 0) "
        ' pedidoAberto begins with the status join and its where clause, so it must follow the
        ' last join of each subquery it ends. It selects open sales orders of the product and
        ' company that count in the available stock.
        Dim pedidoAberto As String = " inner join dbo.TAB_PedidosStatus st1 on st1.Cod = ped1.Status where itn1.CodProdutos = kar.CodProdutos and ped1.Tipo = 'V' and ped1.Situacao = 'N' and st1.Disponivel = 1 and ped1.Status <> 2 and ped1.CodEmpresas = kar.CodEmpresas "
        ' The orders term is ordered less invoiced plus returned. For example, 20 ordered, 12
        ' invoiced and 2 returned subtract 10. The inner sums are never NULL, so the outer isnull
        ' gives 0 only when no order quantity exists.
        disponivel &= " - isnull((select sum(itn1.Quantidade) from dbo.TAB_PedidosItens itn1 inner join dbo.TAB_Pedidos ped1 on ped1.Cod = itn1.CodPedidos " & pedidoAberto & ") "
        disponivel &= "   - (select isnull(sum(isnull(itn1.QuantidadeLiquida, 0)), 0) from dbo.TAB_NotasItens itn1 inner join dbo.TAB_Notas nt1 on nt1.Cod = itn1.CodNotas "
        disponivel &= "     inner join dbo.TAB_Pedidos ped1 on ped1.Cod = itn1.CodPedidos " & pedidoAberto & " and nt1.Situacao = 'N') "
        disponivel &= "   + (select isnull(sum(isnull(itn1.QuantidadeLiquida, 0)), 0) from dbo.TAB_NotasItens itn1 inner join dbo.TAB_Notas nt1 on nt1.Cod = itn1.CodNotas "
        disponivel &= "     inner join dbo.TAB_PedidosItens itp1 on itp1.Cod = itn1.CodPedidosItensDevolucao inner join dbo.TAB_Pedidos ped1 on ped1.Cod = itp1.CodPedidos "
        ' The returns are note items whose CodPedidosItensDevolucao points to an item of an open
        ' order; their quantity goes back into the available stock.
        disponivel &= pedidoAberto & " and isnull(itn1.CodPedidosItensDevolucao, 0) > 0 and nt1.Situacao = 'N'), 0) "
        ' Every term refers to kar.CodProdutos and kar.CodEmpresas, so disponivel works only
        ' inside a query whose source has the alias kar. For example, stock 100, service orders 5,
        ' pre-sales 3, orders 10 and future deliveries 7 give 75.
        disponivel &= " - isnull((select sum(v.Quantidade) from dbo.VIEW_EstoqueDisponivelSaldoVendaEntregaFutura v where v.CodProdutos = kar.CodProdutos and v.CodEmpresas = kar.CodEmpresas), 0)) "

        ' A company is in Corteva's integration when the general settings' EmpresasIntegracaoCorteva
        ' (codes separated by commas) lists it, or lists none (NULL).
        Dim integracaoCorteva = Function(codEmpresas As String) " exists (select 1 from dbo.TAB_ConfiguradorGeral cfg where cfg.EmpresasIntegracaoCorteva is null " &
            " or ',' + replace(cfg.EmpresasIntegracaoCorteva, ' ', '') + ',' like '%,' + convert(varchar(20), " & codEmpresas & ") + ',%') "

        ' Corteva (a client's code other than 12327): the companies of its integration as
        ' Corteva.Distributor gives them.
        strSQL = " Create VIEW [dbo].[corteva_DISTRIBUTOR] as "
        ' Each column is converted to a fixed type and width, and a convert to a shorter varchar
        ' cuts longer text.
        strSQL &= " select convert(varchar(20), emp.Cod) as codi_rev, convert(varchar(60), emp.RazaoSocial) as raza_rev, convert(varchar(60), isnull(emp.Descricao, '')) as fant_rev, "
        strSQL &= " convert(varchar(20), isnull(emp.InscricaoEstadual, '')) as inse_rev, convert(varchar(14), emp.CNPJ) as cnpj_rev, convert(varchar(7), cid.CodCidadeIBGE) as muni_rev, "
        strSQL &= " convert(varchar(15), dbo.FUN_SomenteNumeros(emp.Telefone)) as fone_rev, convert(varchar(70), emp.Email) as mail_rev "
        strSQL &= " from dbo.TAB_Empresas emp "
        strSQL &= " inner join dbo.TAB_Cidades cid on emp.CodCidades = cid.Cod "
        ' integracaoCorteva wraps both the list and the code in commas and strips spaces, so whole
        ' codes match. For example, a setting of "1, 3" becomes ",1,3,": company 3 matches
        ' "%,3,%", while 13 does not. Any settings row with a NULL list admits every company.
        strSQL &= " where" & integracaoCorteva("emp.Cod")
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' Each lot of each item of Corteva's products in notes of natures integrated with it, as
        ' Corteva.Invoice gives them, and the sale date (data_filtro) the controller filters on.
        strSQL = " Create VIEW [dbo].[corteva_INVOICE_INVOICEITEM] as "
        ' produtosFornecedor(1) gives the CTE text without "with". max(pf.CodClientes) leaves one
        ' supplier per product, so the join to it does not repeat items. For example, a product
        ' supplied by configured clients 40 and 75 yields one row with 75.
        strSQL &= " with " & produtosFornecedor(1)
        ' codi_ped comes from the derived table below, where a NULL order code is already 0.
        strSQL &= " select convert(varchar(max), nt.Cod) as codi_ven, convert(varchar(max), it.CodPedidos) as codi_ped, convert(varchar(20), nt.CodEmpresas) as codi_rev, "
        strSQL &= " convert(varchar(max), pf.CodClientes) as codi_fab, convert(varchar(2), nt.Modelo) as modl_ven, convert(varchar(14), emp.CNPJ) as emit_ven, "
        strSQL &= " convert(varchar(20), nt.NumeroNota) as nume_ven, convert(varchar(20), nt.Serie) as seri_ven, "
        ' Notes without an NFe key carry the text 'registroSemId' in chav_ven.
        strSQL &= " convert(varchar(44), case when isnull(nt.NFeID, '') <> '' then nt.NFeID else 'registroSemId' end) as chav_ven, convert(varchar(1), nat.FinalidadeNFe) as fina_ven, "
        ' data_ven is the sale date as text, while data_filtro keeps the same date as a date for
        ' the controller's filter.
        strSQL &= " convert(varchar, convert(date, " & dataVenda & ", 126)) as data_ven, "
        ' datv_ven is the note's latest payment date, or its issue date when it has no payment
        ' rows.
        strSQL &= " convert(varchar, convert(date, isnull((select top 1 Data from dbo.TAB_NotasFormasPagamento pag where pag.CodNotas = nt.Cod order by Data desc), nt.DataEmissao), 126)) as datv_ven, "
        ' Columns the note does not hold are typed NULLs, so the view still exposes them with a
        ' fixed type.
        strSQL &= " convert(varchar(max), null) as obsv_ven, convert(varchar(max), convert(varchar, nt.NotaOrigem)) as orig_ven, convert(varchar(20), null) as codi_con, "
        strSQL &= " convert(varchar(60), null) as desc_con, convert(varchar(1), null) as tipo_con, convert(varchar(60), null) as praz_con, convert(varchar(20), null) as inde_ven, "
        strSQL &= " convert(varchar(60), null) as dind_ven, convert(varchar(2), null) as bund_ven, convert(numeric(18, 9), null) as cota_ven, "
        ' oper_ven and cfop_ven are the CFOP without dots; cfop_ven is cut to 4 characters.
        strSQL &= " convert(varchar(20), replace(it.CFOP, '.', '')) as oper_ven, convert(varchar(4), replace(it.CFOP, '.', '')) as cfop_ven, "
        ' The view does not filter on the note's situation, so notes not in force appear with
        ' stat_ven 'C'.
        strSQL &= " convert(varchar(1), case nt.Situacao when 'N' then 'A' else 'C' end) as stat_ven, convert(varchar(14), " & documento & ") as dest_ven, "
        ' A nature of Tipo 0 gives 'E'; any other value gives 'S'.
        strSQL &= " convert(varchar(60), nat.Descricao) as desc_opr, convert(varchar(1), case nat.Tipo when 0 then 'E' else 'S' end) as sina_opr, "
        strSQL &= " convert(varchar(20), nt.CodClientes) as codi_cli, convert(varchar(max), it.CodProdutos) as codi_pro, convert(varchar(60), prod.Descricao) as desc_pro, "
        strSQL &= " convert(varchar(8), prod.NCM) as ncmp_pro, convert(varchar(10), prod.UnidadeVenda) as unid_pro, " & codigoBarras
        ' The derived table turns a missing lot into '', which nullif turns back into NULL here.
        strSQL &= " convert(varchar(15), null) as cind_pro, convert(varchar(20), nullif(it.Lote, '')) as lote_ivn, " & semente & ", "
        strSQL &= " convert(varchar(60), null) as trat_pro, convert(numeric(18, 4), it.ValorICM) as trib_ivn, convert(varchar(20), null) as codi_cul, convert(varchar(60), null) as desc_cul, "
        strSQL &= " convert(varchar(20), null) as crec_ivn, convert(varchar(20), null) as drec_ivn, convert(numeric(18, 4), it.ValorTotal) as pbru_ivn, "
        ' qtde_ivn is the lot's quantity, or the whole item's quantity when it has no lots.
        strSQL &= " convert(numeric(18, 4), it.ValorLiquido) as pliq_ivn, convert(numeric(18, 3), it.QuantidadeLiquida) as qtde_ivn, "
        strSQL &= " convert(varchar(20), nullif(nt.CodVendedor, 0)) as codi_ved, convert(varchar(60), nullif(fun.Descricao, '')) as nome_ved, "
        strSQL &= " convert(varchar(14), dbo.FUN_SomenteNumeros(nullif(fun.CPF, ''))) as cpfc_ved, "
        ' Each address field comes from the note's delivery address when that field is not empty;
        ' otherwise it comes from the client. So one row can mix fields of both.
        strSQL &= " convert(varchar(60), case when isnull(cliEnd.Endereco, '') <> '' then cliEnd.Endereco else cli.Endereco end) as enco_ivn, "
        strSQL &= " convert(varchar(10), case when isnull(cliEnd.EnderecoNumero, '') <> '' then cliEnd.EnderecoNumero else cli.EnderecoNumero end) as nume_ivn, "
        strSQL &= " convert(varchar(40), case when isnull(cliEnd.Bairro, '') <> '' then cliEnd.Bairro else cli.Bairro end) as bair_ivn, "
        strSQL &= " convert(varchar(60), case when isnull(cliEnd.EnderecoComplemento, '') <> '' then cliEnd.EnderecoComplemento else cli.EnderecoComplemento end) as comp_ivn, "
        strSQL &= " convert(varchar(9), case when isnull(cliEnd.CEP, '') <> '' then dbo.FUN_SomenteNumeros(cliEnd.CEP) else dbo.FUN_SomenteNumeros(isnull(cli.CEP, '')) end) as cepc_ivn, "
        ' The note's city is used when its code is above 0; otherwise the client's city is used.
        strSQL &= " convert(varchar(7), case when isnull(nt.CodCidades, 0) > 0 then cidNt.CodCidadeIBGE else cid.CodCidadeIBGE end) as muni_ivn, "
        strSQL &= " convert(varchar(14), " & documento & ") as cnpj_cli, " & inscricao
        strSQL &= " convert(varchar(65), cli.Descricao) as nome_cli, convert(varchar(60), cli.Endereco) as enco_cli, convert(varchar(10), null) as nume_cli, "
        strSQL &= " convert(varchar(40), cli.Bairro) as bair_cli, convert(varchar(60), null) as comp_cli, convert(varchar(9), cli.CEP) as cepc_cli, "
        strSQL &= " convert(varchar(7), cid.CodCidadeIBGE) as muni_cli, " & telefone(False) & " as tele_cli, convert(varchar(15), null) as tel2_cli, " & telefone(True) & " as celu_cli, " & email
        ' A client never changed gets a fixed placeholder date, and a missing birth date gives ''.
        strSQL &= " isnull(cli.DataUltimaAlteracao, '01/01/1900') as duma_cli, isnull(convert(varchar, convert(date, cli.DataNascimento, 126)), '') as dnac_cli, "
        strSQL &= " convert(date, " & dataVenda & ") as data_filtro "
        strSQL &= " from dbo.TAB_Notas nt "
        ' One row per item and lot: its quantity, gross and net values and ICMS shared by the lot's
        ' share of the item's quantity.
        strSQL &= " inner join (select it.CodNotas, it.CodProdutos, isnull(it.CodPedidos, 0) as CodPedidos, it.CFOP, "
        ' An item with lots shares its ICMS by the lot's part of the quantity. For example, ICMS
        ' 50 on an item of 10 with a lot of 4 gives 20. An item with no lots (NULL from the left
        ' join) keeps the whole ICMS.
        strSQL &= "   sum(case when itl.Quantidade is null then it.ValorICM else it.ValorICM * (itl.Quantidade / it.QuantidadeLiquida) end) as ValorICM, isnull(itl.Lote, '') as Lote, "
        ' With no lots, the quantity is the item's own, or 1 when that is NULL.
        strSQL &= "   sum(case when itl.Quantidade is null then isnull(it.QuantidadeLiquida, 1) else isnull(itl.Quantidade, 0) end) as QuantidadeLiquida, "
        ' ValorTotal is the unit price times the quantity chosen on the previous line.
        strSQL &= "   sum(isnull(it.ValorUnitario, 0) * (case when itl.Quantidade is null then isnull(it.QuantidadeLiquida, 1) else isnull(itl.Quantidade, 1) end)) as ValorTotal, "
        ' The expenses, freight, ST, IPI and surcharge are added whole to each lot's row, while
        ' the discount and rebate are shared by the lot's part of the quantity.
        strSQL &= "   sum(isnull(it.ValorDespesas, 0) + isnull(it.ValorFrete, 0) + isnull(it.ValorSubstituicaoTributaria, 0) + isnull(it.ValorIPI, 0) + isnull(it.ValorAcrescimo, 0) "
        ' For example, unit price 5, a lot of 4 of an item of 10 and a discount of 10 give a
        ' discount share of 4, gross 20 and net 16 when there are no other charges.
        strSQL &= "     - isnull(convert(numeric(19, 4), it.ValorDesconto) * case when itl.Quantidade is null then 1 else convert(numeric(19, 4), itl.Quantidade) / convert(numeric(19, 4), it.QuantidadeLiquida) end, 0) "
        strSQL &= "     - isnull(convert(numeric(19, 4), it.ValorAbatimento) * case when itl.Quantidade is null then 1 else convert(numeric(19, 4), itl.Quantidade) / convert(numeric(19, 4), it.QuantidadeLiquida) end, 0) "
        strSQL &= "     + (isnull(it.ValorUnitario, 0) * (case when itl.Quantidade is null then isnull(it.QuantidadeLiquida, 1) else isnull(itl.Quantidade, 1) end))) as ValorLiquido "
        strSQL &= "   from dbo.TAB_NotasItens it left join dbo.TAB_NotasItensLote itl on itl.CodNotasItens = it.Cod "
        ' Grouping by the item's Cod and its lot gives one row per item and lot. ValorICM is in
        ' the group by because the sum uses it outside an aggregate.
        strSQL &= "   group by it.Cod, it.CodProdutos, it.CodNotas, it.CFOP, isnull(it.CodPedidos, 0), isnull(itl.Lote, ''), it.ValorICM) it on it.CodNotas = nt.Cod "
        ' The inner join to the CTE keeps only the items of the maker's products.
        strSQL &= " inner join ProdutosFornecedores pf on it.CodProdutos = pf.CodProdutos "
        strSQL &= " inner join dbo.TAB_NaturezaOperacao nat on nt.CodNaturezaOperacao = nat.Cod "
        strSQL &= " inner join dbo.TAB_Clientes cli on nt.CodClientes = cli.Cod "
        strSQL &= " inner join dbo.TAB_Produtos prod on it.CodProdutos = prod.Cod "
        ' Products without a group are dropped here, and groups of Classificacao 3 are dropped by
        ' the where below.
        strSQL &= " inner join dbo.TAB_ProdutosGrupos grp on prod.CodProdutosGrupos = grp.Cod "
        strSQL &= " inner join dbo.TAB_Empresas emp on nt.CodEmpresas = emp.Cod "
        ' Clients without a city row are dropped.
        strSQL &= " inner join dbo.TAB_Cidades cid on cli.CodCidades = cid.Cod "
        strSQL &= " left join dbo.TAB_ClientesEnderecos cliEnd on nt.CodClientesEnderecos = cliEnd.Cod "
        strSQL &= " left join dbo.TAB_Funcionarios fun on nt.CodVendedor = fun.Cod "
        strSQL &= " left join dbo.TAB_Cidades cidNt on nt.CodCidades = cidNt.Cod "
        ' A note needs a nature flagged IntegrarCorteva and a company that integracaoCorteva
        ' admits.
        strSQL &= " where isnull(grp.Classificacao, 0) <> 3 and nat.IntegrarCorteva = 1 and" & integracaoCorteva("nt.CodEmpresas")
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' For each day, each lot of Corteva's products that the Kardex of a company of its
        ' integration holds (type 1; an empty lot as none), its balance at the end of the day and
        ' the product's available quantity, as Corteva.Stock gives them; data_filtro is the day.
        strSQL = " Create VIEW [dbo].[corteva_PRODUCTSTOCK] as "
        ' One "with" opens both CTEs, so the two definitions are joined with a comma.
        strSQL &= " with " & produtosFornecedor(1) & ", " & datas
        strSQL &= " select convert(varchar(20), kar.CodEmpresas) as codi_rev, convert(varchar(max), pf.CodClientes) as codi_fab, convert(varchar(max), pf.CodProdutos) as codi_pro, "
        strSQL &= " convert(varchar(60), prod.Descricao) as desc_pro, convert(varchar(10), prod.UnidadeVenda) as unid_pro, convert(varchar(8), prod.NCM) as ncmp_pro, " & codigoBarras
        strSQL &= " convert(varchar(15), null) as cind_pro, convert(varchar, convert(date, Datas.DataAtual, 126)) as date_pro, " & semente & ", convert(varchar(60), null) as trat_pro, "
        ' saldoKardex reads the given column of the highest-Cod kardex row for the product, lot
        ' and company, type 1, dated within the limit. It gives 0 before the first row. For
        ' example, with rows Cod 10 (day 3, 40) and Cod 12 (day 5, 25), day 4 gives 40 and day 6
        ' gives 25.
        strSQL &= " convert(numeric(18, 3), " & saldoKardex("EstoqueAtual", "isnull(kar.Lote, '')", "<= Datas.DataAtual") & ") as qtde_pro, "
        ' The available quantity has no date, so qtdi_pro repeats the current value on every day's
        ' row.
        strSQL &= " convert(numeric(18, 3), " & disponivel & ") as qtdi_pro, convert(numeric(18, 3), 0) as qttr_pro, convert(numeric(18, 3), 0) as qtbl_pro, "
        strSQL &= " convert(varchar(20), kar.Lote) as lote_pro, Datas.DataAtual as data_filtro "
        strSQL &= " from Datas "
        ' nullif makes '' and NULL lots one row after distinct, and the lookup above compares that
        ' lot as ''. The cross join makes days × combinations rows; for example, 3000 days and 200
        ' combinations give 600000 rows before any filter a reader adds.
        strSQL &= " cross join (select distinct k.CodEmpresas, k.CodProdutos, nullif(k.Lote, '') as Lote from dbo.TAB_Kardex k where k.TipoEstoque = 1) kar "
        strSQL &= " inner join ProdutosFornecedores pf on pf.CodProdutos = kar.CodProdutos "
        strSQL &= " inner join dbo.TAB_Produtos prod on prod.Cod = kar.CodProdutos "
        strSQL &= " inner join dbo.TAB_ProdutosGrupos grp on prod.CodProdutosGrupos = grp.Cod "
        ' Group classification 3 and companies outside the integration are left out.
        strSQL &= " where isnull(grp.Classificacao, 0) <> 3 and" & integracaoCorteva("kar.CodEmpresas")
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' A client of the notes with the maker's products (ProdutosFornecedores) of the views below: its
        ' document, address and city, and the notes (models 55, 65, 2D and 01) that bring it in.
        Dim cnpjCliente As String = " convert(varchar(14), case isnull(cli.TipoPessoa, 0) when 0 then convert(varchar(14), cli.CPF) when 1 then convert(varchar(14), cli.CNPJ) end) as cnpj_cli, "
        Dim enderecoCliente As String = " convert(varchar(65), cli.Descricao) as nome_cli, convert(varchar(60), cli.Endereco) as enco_cli, convert(varchar(10), null) as nume_cli, " &
            " convert(varchar(40), cli.Bairro) as bair_cli, convert(varchar(60), null) as comp_cli, convert(varchar(9), dbo.FUN_SomenteNumeros(cli.CEP)) as cepc_cli, " &
            " convert(char(7), cid.CodCidadeIBGE) as muni_cli "
        ' The joins through notes and items repeat a client once per matching item, so every view
        ' using this text selects distinct. The text needs the ProdutosFornecedores CTE in scope.
        Dim clientesNotas As String = " from dbo.TAB_Clientes cli " &
            " inner join dbo.TAB_Notas nt on nt.CodClientes = cli.Cod and nt.Modelo in ('55', '65', '2D', '01') " &
            " inner join dbo.TAB_NotasItens it on nt.Cod = it.CodNotas " &
            " inner join ProdutosFornecedores pf on it.CodProdutos = pf.CodProdutos " &
            " inner join dbo.TAB_Cidades cid on cli.CodCidades = cid.Cod "

        ' The clients of notes (models 55, 65, 2D and 01) with Corteva's products, per company of its
        ' integration, as Corteva.CliAndProp gives them.
        strSQL = " Create VIEW [dbo].[corteva_CLIENT] as "
        strSQL &= " with " & produtosFornecedor(1)
        ' distinct collapses the item rows to one per company and client.
        strSQL &= " select distinct convert(varchar(20), nt.CodEmpresas) as codi_rev, convert(varchar(20), cli.Cod) as codi_cli, "
        strSQL &= cnpjCliente & inscricao & enderecoCliente & ", " & telefone(False) & " as tele_cli, convert(varchar(15), null) as tel2_cli, " & telefone(True) & " as celu_cli, " & email
        ' dnac_cli stays NULL when the birth date is missing.
        strSQL &= " convert(datetime, isnull(cli.DataUltimaAlteracao, '01/01/1900')) as duma_cli, convert(date, cli.DataNascimento, 126) as dnac_cli "
        strSQL &= clientesNotas
        ' The company of each note must be one that integracaoCorteva admits.
        strSQL &= " where" & integracaoCorteva("nt.CodEmpresas")
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' Basf (a client's code other than 23558): every company, as Basf.Distributor gives it.
        strSQL = " Create VIEW [Basf].[BASF_DISTRIBUTOR] as "
        ' There is no filter, so every company that has a city row is listed.
        strSQL &= " select convert(varchar(20), emp.Cod) as codi_rev, convert(varchar(60), emp.RazaoSocial) as raza_rev, convert(varchar(60), isnull(emp.Descricao, '')) as fant_rev, "
        strSQL &= " convert(varchar(14), emp.CNPJ) as cnpj_rev, convert(char(7), cid.CodCidadeIBGE) as muni_rev "
        strSQL &= " from dbo.TAB_Empresas emp inner join dbo.TAB_Cidades cid on emp.CodCidades = cid.Cod "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' Each item of Basf's products in notes, with its payment and property, as Basf.Invoice
        ' gives it; the controller filters on the sale date data_ven.
        Dim pagamento As String = " (select top 1 Tipo from dbo.TAB_NotasFormasPagamento pag where pag.CodNotas = nt.Cod) "
        strSQL = " Create VIEW [Basf].[BASF_INVOICE_INVOICEITEM] as "
        strSQL &= " with " & produtosFornecedor(2)
        strSQL &= " select convert(varchar(max), nt.Cod) as codi_ven, convert(varchar(20), nt.CodEmpresas) as codi_rev, convert(varchar(20), pf.CodClientes) as codi_fab, "
        strSQL &= " convert(varchar(20), nt.NumeroNota) as nume_ven, convert(varchar(20), nt.Serie) as seri_ven, convert(varchar(1), nat.FinalidadeNFe) as fina_ven, "
        strSQL &= " convert(date, " & dataVenda & ", 126) as data_ven, "
        strSQL &= " convert(date, (select top 1 Data from dbo.TAB_NotasFormasPagamento pag where pag.CodNotas = nt.Cod), 126) as datv_ven, "
        strSQL &= " convert(varchar(max), convert(varchar, nt.NotaOrigem)) as orig_ven, convert(varchar(20), " & pagamento & ") as codi_con, "
        ' Payment types 1 to 7 are named; any other value, or no payment row, gives NULL.
        strSQL &= " convert(varchar(60), case " & pagamento & " when 1 then 'Dinheiro' when 2 then 'Cheque' when 3 then 'Cartao' when 4 then 'Boleto' when 5 then 'A Prazo' "
        strSQL &= "   when 6 then 'Credito/Adiantamento' when 7 then 'Devolucao' else null end) as desc_con, "
        ' With a payment type above 0, a note of Tipo 0 gives 'P' and any other gives 'R'.
        strSQL &= " convert(varchar(1), case when " & pagamento & " > 0 then case nt.Tipo when 0 then 'P' else 'R' end else null end) as tipo_con, "
        ' The average term comes from dbo.V_NotasPrazoMedio, or is 1 when it has no row for the
        ' note.
        strSQL &= " convert(varchar(60), case when " & pagamento & " > 0 then isnull((select top 1 v.PrazoMedio from dbo.V_NotasPrazoMedio v where v.Cod = nt.Cod), 1) else null end) as praz_con, "
        strSQL &= " convert(varchar(20), replace(it.CFOP, '.', '')) as oper_ven, convert(varchar(60), nat.Descricao) as desc_opr, "
        strSQL &= " convert(varchar(1), case nat.Tipo when 0 then 'E' else 'S' end) as sina_opr, convert(varchar(4), replace(it.CFOP, '.', '')) as cfop_ven, "
        strSQL &= " convert(varchar(1), case nt.Situacao when 'N' then 'A' else 'C' end) as stat_ven, convert(varchar(14), " & documento & ") as dest_ven, "
        strSQL &= " convert(varchar(20), nt.CodClientes) as codi_cli, convert(varchar(14), " & documento & ") as cnpj_cli, convert(varchar(65), cli.Descricao) as nome_cli, "
        ' A street number that isnumeric rejects becomes NULL.
        strSQL &= " convert(varchar(60), nullif(cli.Endereco, '')) as enco_cli, convert(varchar(10), case when isnumeric(cli.EnderecoNumero) = 1 then cli.EnderecoNumero else null end) as nume_cli, "
        strSQL &= " convert(varchar(40), nullif(cli.Bairro, '')) as bair_cli, convert(varchar(60), nullif(cli.EnderecoComplemento, '')) as comp_cli, "
        strSQL &= " convert(varchar(9), nullif(dbo.FUN_SomenteNumeros(cli.CEP), '')) as cepc_cli, convert(char(7), nullif(cid.CodCidadeIBGE, '')) as muni_cli, "
        ' The property is the note's inscription; codi_prp is 0 when the note has none.
        strSQL &= " convert(varchar(20), isnull(nullif(cliIns.Cod, ''), 0)) as codi_prp, "
        ' The property name is the inscription's description, or else its district and address.
        ' When + with a NULL part yields NULL, the client's name is used.
        strSQL &= " convert(varchar(60), isnull(nullif(case isnull(cliIns.Descricao, '') when '' then cliIns.Bairro + ' ' + cliIns.Endereco else cliIns.Descricao end, ''), cli.Descricao)) as nome_prp, "
        ' Each property address field falls back to the client's field when the inscription's is
        ' empty or missing.
        strSQL &= " convert(real, null) as area_prp, isnull(nullif(convert(varchar(60), cliIns.Endereco), ''), cli.Endereco) as enco_prp, "
        strSQL &= " isnull(nullif(convert(varchar(40), cliIns.Bairro), ''), cli.Bairro) as bair_prp, isnull(nullif(convert(varchar(60), cliIns.EnderecoComplemento), ''), cli.EnderecoComplemento) as comp_prp, "
        strSQL &= " isnull(nullif(convert(varchar(9), dbo.FUN_SomenteNumeros(cliIns.CEP)), ''), cli.CEP) as cepp_prp, "
        strSQL &= " isnull(nullif(convert(char(7), cidIns.CodCidadeIBGE), ''), cid.CodCidadeIBGE) as muni_prp, convert(datetime, null) as duma_prp, "
        strSQL &= " convert(varchar(20), it.CodProdutos) as codi_pro, convert(varchar(60), prod.Descricao) as desc_pro, convert(varchar(10), prod.UnidadeVenda) as unid_pro, " & codigoBarras
        strSQL &= " convert(varchar(20), null) as lote_ivn, convert(numeric(18, 4), isnull(it.ValorICM, 0)) as icms_ivn, convert(numeric(18, 4), isnull(it.ValorIPI, 0)) as iipi_ivn, "
        strSQL &= " convert(numeric(18, 4), isnull(it.ValorPIS, 0)) as ipis_ivn, convert(numeric(18, 4), isnull(it.ValorCOFINS, 0)) as icof_ivn, "
        strSQL &= " convert(varchar(20), nullif(it.CodCulturas, 0)) as codi_cul, convert(varchar(60), cul.Descricao) as desc_cul, "
        ' pbru_ivn is price times quantity, with 1 when the quantity is NULL.
        strSQL &= " convert(numeric(18, 4), (isnull(it.ValorUnitario, 0) * isnull(it.QuantidadeLiquida, 1))) as pbru_ivn, "
        ' The net value adds the charges and takes off only the discount, per whole item, with no
        ' split by lot.
        strSQL &= " convert(numeric(18, 4), (isnull(it.ValorDespesas, 0) + isnull(it.ValorFrete, 0) + isnull(it.ValorSubstituicaoTributaria, 0) + isnull(it.ValorIPI, 0) "
        strSQL &= "   + isnull(it.ValorAcrescimo, 0) - isnull(it.ValorDesconto, 0) + (isnull(it.ValorUnitario, 0) * isnull(it.QuantidadeLiquida, 1)))) as pliq_ivn, "
        strSQL &= " convert(numeric(18, 4), 0) as pbar_ivn, convert(numeric(18, 4), it.QuantidadeLiquida) as qtde_ivn, convert(varchar(20), nullif(nt.CodVendedor, 0)) as codi_ved, "
        strSQL &= " nullif(convert(varchar(60), fun.Descricao), '') as nome_ved, nullif(convert(varchar(14), dbo.FUN_SomenteNumeros(fun.CPF)), '') as cpfc_ved "
        ' There is no where clause, so notes of every situation and nature that carry the maker's
        ' products appear.
        strSQL &= " from dbo.TAB_Notas nt "
        strSQL &= " inner join dbo.TAB_NotasItens it on it.CodNotas = nt.Cod "
        strSQL &= " inner join ProdutosFornecedores pf on it.CodProdutos = pf.CodProdutos "
        strSQL &= " inner join dbo.TAB_NaturezaOperacao nat on nt.CodNaturezaOperacao = nat.Cod "
        strSQL &= " inner join dbo.TAB_Clientes cli on nt.CodClientes = cli.Cod "
        strSQL &= " inner join dbo.TAB_Produtos prod on it.CodProdutos = prod.Cod "
        strSQL &= " inner join dbo.TAB_Cidades cid on cid.Cod = cli.CodCidades "
        strSQL &= " left join dbo.TAB_Funcionarios fun on nt.CodVendedor = fun.Cod "
        strSQL &= " left join dbo.TAB_ClientesInscricoes cliIns on nt.CodClientesInscricoes = cliIns.Cod "
        strSQL &= " left join dbo.TAB_Cidades cidIns on cidIns.Cod = cliIns.CodCidades "
        ' The crop is a left join, so items without one keep desc_cul NULL.
        strSQL &= " left join dbo.TAB_Culturas cul on cul.Cod = it.CodCulturas "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' For each day, each lot of Basf's products that a company's Kardex holds (type 1), its
        ' balance and average cost at the end of the day, as Basf.Stock gives them.
        strSQL = " Create VIEW [Basf].[BASF_PRODUCTSTOCK] as "
        ' The stock view takes the day list and the maker's products, joined as in the kind 1
        ' view.
        strSQL &= " with " & produtosFornecedor(2) & ", " & datas
        strSQL &= " select convert(varchar(20), kar.CodEmpresas) as codi_rev, convert(varchar(20), pf.CodClientes) as codi_fab, convert(varchar(20), prod.Cod) as codi_pro, "
        strSQL &= " convert(varchar(60), prod.Descricao) as desc_pro, convert(varchar(10), prod.UnidadeVenda) as unid_pro, " & codigoBarras
        strSQL &= " convert(date, Datas.DataAtual, 126) as date_pro, convert(varchar(20), nullif(kar.Lote, '')) as lote_pro, "
        ' Unlike the kind 1 stock, the lot is passed as kar.Lote unchanged.
        strSQL &= " convert(numeric(18, 3), " & saldoKardex("EstoqueAtual", "kar.Lote", "<= Datas.DataAtual") & ") as qtde_pro, "
        strSQL &= " convert(numeric(18, 3), 0) as qtdi_pro, convert(numeric(18, 3), 0) as qttr_pro, convert(numeric(18, 3), 0) as qtbl_pro, "
        ' cmed_pro uses the same lookup on CustoMedio, so it is the average cost of the day's last
        ' kardex row.
        strSQL &= " convert(numeric(18, 4), " & saldoKardex("CustoMedio", "kar.Lote", "<= Datas.DataAtual") & ") as cmed_pro, convert(numeric(18, 4), 0) as cuen_pro "
        strSQL &= " from Datas "
        ' The distinct keeps the lot as stored, so '' and NULL lots are separate rows.
        strSQL &= " cross join (select distinct k.CodEmpresas, k.CodProdutos, k.Lote from dbo.TAB_Kardex k where k.TipoEstoque = 1) kar "
        strSQL &= " inner join ProdutosFornecedores pf on pf.CodProdutos = kar.CodProdutos "
        strSQL &= " inner join dbo.TAB_Produtos prod on prod.Cod = kar.CodProdutos "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' The clients of notes (models 55, 65, 2D and 01) with Basf's products, per company (codi_rev),
        ' as Basf.FinancialAndReceiving gives them.
        strSQL = " Create VIEW [Basf].[BASF_CLIENT] as "
        strSQL &= " with " & produtosFornecedor(2)
        strSQL &= " select distinct convert(varchar(20), nt.CodEmpresas) as codi_rev, convert(varchar(20), cli.Cod) as codi_cli, "
        ' cnpjCliente ends with a comma and enderecoCliente does not, so clientesNotas follows
        ' directly with its from clause.
        strSQL &= cnpjCliente & enderecoCliente & clientesNotas
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' Syngenta: for each day with a movement of a lot of its products in a company's Kardex
        ' (type 1), the lot's balance at the end of the day and the product's own stock in the
        ' company (EstoqueGeral), the stock Implanta's stock queries give.
        strSQL = " Create VIEW [syngenta].[PRODUCTSTOCK] as "
        strSQL &= " with " & produtosFornecedor(8)
        ' date_pro is a day on which the lot had a movement; days without movement give no row.
        strSQL &= " select convert(varchar(20), kar.CodEmpresas) as codi_rev, convert(varchar(20), kar.CodProdutos) as codi_pro, kar.Data as date_pro, "
        strSQL &= " convert(varchar(20), nullif(kar.Lote, '')) as lote_pro, "
        ' The limit is the start of the next day, so every movement during the day counts. For
        ' example, a movement at 15:00 of day 4 is before day 5 at 00:00.
        strSQL &= " convert(numeric(18, 3), " & saldoKardex("EstoqueAtual", "kar.Lote", "< dateadd(day, 1, kar.Data)") & ") as qtde_pro, "
        ' EstoqueGeral is the current type 1 stock of the product in the company over all lots,
        ' not the stock as of date_pro.
        strSQL &= " convert(numeric(18, 3), isnull((select sum(est.EstoqueAtual) from dbo.TAB_ProdutosEstoque est where est.CodProdutos = kar.CodProdutos "
        strSQL &= "   and est.CodEmpresas = kar.CodEmpresas and est.TipoEstoque = 1), 0)) as EstoqueGeral "
        ' convert(date, k.Data) drops the time, so several movements on one day give one row.
        strSQL &= " from (select distinct k.CodEmpresas, k.CodProdutos, k.Lote, convert(date, k.Data) as Data from dbo.TAB_Kardex k "
        ' Filtering by the maker's products inside the derived table keeps other products out
        ' before the distinct.
        strSQL &= "   inner join ProdutosFornecedores pf on pf.CodProdutos = k.CodProdutos where k.TipoEstoque = 1) kar "
        list.Add(New Entidades.QuerySQL With {.Query = strSQL})

        ' The list's order is creation order; no view here reads another view of this list.
        Return list
    End Function

End Class
End Namespace
