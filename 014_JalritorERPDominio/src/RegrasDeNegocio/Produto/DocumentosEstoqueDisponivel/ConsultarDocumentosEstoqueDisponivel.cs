/*
 * Builds and shows a list of open documents for one product: order, pre-sale, service order,
 * future-delivery, production and seed-production documents that affect its available stock.
 * MontaGridDocumentosEstoqueDisponivel stores the filters in _mvFiltros and then calls
 * CarregaDados. CarregaDados reads the stock formula and, for each document kind whose operator is
 * filled in, adds one SELECT from a RetornaSQL* method. It joins these with UNION ALL into a CTE,
 * runs it, drops zero balances and sorts the result by the grid's sort settings. The RetornaSQL*
 * methods read _mvFiltros, so the filters must be stored before CarregaDados runs.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.DocumentosEstoqueDisponivel.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Controls;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data;
using System.Linq;
using System.Text;
using System.Web.UI.WebControls;
using GridView = Jalritor.Util.UI.Controls.GridView;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.DocumentosEstoqueDisponivel
{
    /// <summary>
    /// Each RetornaSQL* fragment must return the same nine columns in the same order (Cod,
    /// Documento, URL, PrevisaoEntrega, Numero, DataEmissao, Cultura, Cliente, Saldo), because they
    /// are combined by UNION ALL and read through the outer CTE.
    /// </summary>
    public class ConsultarDocumentosEstoqueDisponivel
    {
        /// <summary>
        /// Database context used both to read the stock formula and to run the generated query; it
        /// is either passed in by the caller or created by the constructor.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Filters for the current grid build, set by MontaGridDocumentosEstoqueDisponivel and read
        /// by every SQL builder; it is null until that method has run once.
        /// </summary>
        private MV_Filtros _mvFiltros;

        /// <summary>
        /// A caller can pass its own context so this class works against the same one; when none is
        /// given a new DataBaseEntities is created.
        /// </summary>
        public ConsultarDocumentosEstoqueDisponivel(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Entry point: it stores the filters first, because CarregaDados and the SQL builders read
        /// them from the field, and only then loads and binds the data. pagina is passed on to the
        /// grid helper unchanged.
        /// </summary>
        public void MontaGridDocumentosEstoqueDisponivel(GridView gridView, MV_Filtros mvFiltros, int pagina = 0)
        {
            _mvFiltros = mvFiltros;
            DataTable tab = CarregaDados(gridView);
            Componentes.GridViewHelper.MontaGridView(gridView, tab, pagina);
            // Column 1 is limited to the ApenasPC visibility setting through the shared helper,
            // which takes the grid by ref.
            Jalritor.Util.UI.GridViewHelper.DefineVisibilidadeColuna(ref gridView, 1, VisibilidadeGridView.ApenasPC);
            // Column 5 is shown only when the insumos module is on; when it is off, every fragment
            // returns an empty Cultura value anyway.
            gridView.Columns[5].Visible = mvFiltros.UtilizaModuloInsumos;
            // Column 6 is shown only when at least one loaded row has a Documento label containing
            // "Ped.", which only the sales and purchase order fragments produce.
            gridView.Columns[6].Visible = tab.Select("Documento LIKE '%Ped.%'").Any();
        }

        /// <summary>
        /// Builds the full query from the stock formula, runs it and returns the rows already
        /// sorted. It throws RegraDeNegocioException when the formula has no operator for any
        /// document kind.
        /// </summary>
        private DataTable CarregaDados(GridView gridView)
        {
            var sql = new StringBuilder();
            var sqlDoc = new StringBuilder();
            var estoque = new Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.EstoqueDisponivel(_db);
            // The formula chosen in the filters decides which document kinds take part and,
            // through each operator text, the label shown in the Documento column.
            MV_FormulaEstoqueDisponivel formula = estoque.RetornaFormulaEstoqueDisponivel(_mvFiltros.FormulaEstoqueDisponivel);

            // Every block follows the same pattern: it adds a separator only when something is
            // already there, then appends the fragment. Single quotes in the operator are doubled
            // because the operator is embedded inside a quoted SQL literal in the Documento label.
            // Example: with only the service-order and pre-sale operators set, sqlDoc ends up as
            // the service-order SELECT, then UNION ALL, then the pre-sale SELECT.
            if (!string.IsNullOrWhiteSpace(formula.OrdensServicosOperador))
            {
                AdicionaUnionAll(sqlDoc);
                sqlDoc.AppendLine(this.RetornaSQLOrdensServicos(formula.OrdensServicosOperador.Replace("'", "''")));
            }

            if (!string.IsNullOrWhiteSpace(formula.PreVendaOperador))
            {
                AdicionaUnionAll(sqlDoc);
                sqlDoc.AppendLine(this.RetornaSQLPreVenda(formula.PreVendaOperador.Replace("'", "''")));
            }

            if (!string.IsNullOrWhiteSpace(formula.PedidosVendaOperador))
            {
                AdicionaUnionAll(sqlDoc);
                sqlDoc.AppendLine(this.RetornaSQLPedidosVenda(formula.PedidosVendaOperador.Replace("'", "''")));
            }

            if (!string.IsNullOrWhiteSpace(formula.PedidosCompraOperador))
            {
                AdicionaUnionAll(sqlDoc);
                sqlDoc.AppendLine(this.RetornaSQLPedidoCompra(formula.PedidosCompraOperador.Replace("'", "''")));
            }

            if (!string.IsNullOrWhiteSpace(formula.VendaEntregaFuturaOperador))
            {
                AdicionaUnionAll(sqlDoc);
                sqlDoc.AppendLine(this.RetornaSQLVendaEntregaFutura(formula.VendaEntregaFuturaOperador.Replace("'", "''")));
            }

            if (!string.IsNullOrWhiteSpace(formula.CompraEntregaFuturaOperador))
            {
                AdicionaUnionAll(sqlDoc);
                sqlDoc.AppendLine(this.RetornaSQLCompraEntregaFutura(formula.CompraEntregaFuturaOperador.Replace("'", "''")));
            }

            if (!string.IsNullOrWhiteSpace(formula.ProducaoOperador))
            {
                AdicionaUnionAll(sqlDoc);
                sqlDoc.AppendLine(this.RetornaSQLProducao(formula.ProducaoOperador.Replace("'", "''")));
            }

            // The Producoes fragment already holds two SELECTs joined by its own UNION ALL, so it
            // adds two kinds of rows.
            if (!string.IsNullOrWhiteSpace(formula.ProducoesOperador))
            {
                AdicionaUnionAll(sqlDoc);
                sqlDoc.AppendLine(this.RetornaSQLProducoes(formula.ProducoesOperador.Replace("'", "''")));
            }

            if (!string.IsNullOrWhiteSpace(formula.ProducoesSementesEtapasOperador))
            {
                AdicionaUnionAll(sqlDoc);
                sqlDoc.AppendLine(this.RetornaSQLProducoesSementes(formula.ProducoesSementesEtapasOperador.Replace("'", "''")));
            }

            // Reached when every operator in the formula is empty or blank, so there is no SELECT
            // to put inside the CTE.
            if (string.IsNullOrWhiteSpace(sqlDoc.ToString())) throw new RegraDeNegocioException("Nenhuma fórmula de estoque encontrada para exibir os documentos.");
           
            // The combined fragments are wrapped in a CTE so the Saldo filter below applies to all
            // document kinds at once.
            sql.AppendLine(" WITH cte_DocumentosDisponivel as ( ");
            sql.AppendLine(sqlDoc.ToString());
            sql.AppendLine(" ) ");
            sql.AppendLine(" SELECT ");
            sql.AppendLine("    docDis.Cod, ");
            sql.AppendLine("    docDis.Documento, ");
            sql.AppendLine("    docDis.URL, ");
            sql.AppendLine("    docDis.PrevisaoEntrega, ");
            sql.AppendLine("    docDis.Numero, ");
            sql.AppendLine("    docDis.DataEmissao, ");
            sql.AppendLine("    docDis.Cultura, ");
            sql.AppendLine("    docDis.Cliente, ");
            sql.AppendLine("    docDis.Saldo ");
            sql.AppendLine(" FROM cte_DocumentosDisponivel docDis ");
            // Only zero balances are dropped, so negative balances still appear. Seed productions
            // are the exception: their fragment already removes non-positive balances with HAVING.
            sql.AppendLine(" WHERE docDis.Saldo != 0 ");
           
            DataTable tab = _db.GerarTabela(sql.ToString(), "tab");

            // Sorting happens in memory after the query. With no column chosen in the grid it
            // falls back to DataEmissao. Example: an empty OrderBy with a Descending direction
            // gives "DataEmissao DESC".
            string orderBy = string.IsNullOrWhiteSpace(gridView.OrderBy) ? "DataEmissao" : gridView.OrderBy;
            string orderByDirection = gridView.OrderByDirection == SortDirection.Descending ? "DESC" : "ASC";

            tab.DefaultView.Sort = orderBy + " " + orderByDirection;
            // ToTable copies the rows in the view's sort order, so the returned table is really
            // sorted and does not just carry a sort on its view.
            tab = tab.DefaultView.ToTable();

            return tab;
        }

        /// <summary>
        /// Sales orders (Tipo 'V') for the product. Each row is one order per delivery date, and
        /// per culture when the insumos module is on, and its balance is the quantity not yet
        /// delivered.
        /// </summary>
        private string RetornaSQLPedidosVenda(string operador)
        {
            var sql = new StringBuilder();
            sql.AppendLine(" SELECT ped.Cod as Cod, ");
            sql.AppendLine(" 'Ped. Venda (" + operador + ")' as Documento, ");
            sql.AppendLine(" 'CD_Pedidos.aspx?Cod=' as URL, ");
            // The item's delivery date is used when it has one, otherwise the order's. Because the
            // GROUP BY repeats this expression, an order whose items have different dates yields
            // one row per date.
            sql.AppendLine(" CASE WHEN pedIt.DataEntrega is null THEN ped.DataEntrega ELSE pedIt.DataEntrega END PrevisaoEntrega, ");
            sql.AppendLine(" CONVERT(varchar, ped.Numero) as Numero, ");
            sql.AppendLine(" ped.Data as DataEmissao, ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.AppendLine(" isnull(cul.Descricao, '') as Cultura, "); else sql.AppendLine(" '' as Cultura, ");
            sql.AppendLine(" isnull(cli.Descricao, '') as Cliente, ");
            // A null delivered quantity counts as zero. Example: items of 10 and 5 units with 4
            // and null delivered give 6 + 5 = 11.
            sql.AppendLine(" SUM(pedIt.Quantidade - isnull(pedIt.QuantidadeEntregue, 0)) as Saldo ");
            sql.AppendLine(" FROM TAB_PedidosItens pedIt ");
            sql.AppendLine(" INNER JOIN TAB_Pedidos ped ON ped.Cod = pedIt.CodPedidos ");
            sql.AppendLine(" INNER JOIN TAB_PedidosStatus pedSt on pedSt.Cod = ped.Status ");
            sql.AppendLine(" INNER JOIN TAB_Clientes cli on cli.Cod = ped.CodClientes ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.AppendLine(" LEFT JOIN TAB_Culturas cul on cul.Cod = pedIt.CodCulturas ");
            // CodProdutos is an int and is written straight into the SQL text.
            sql.AppendLine(string.Format(" WHERE pedIt.CodProdutos = {0} ", _mvFiltros.CodProdutos));
            sql.AppendLine(" AND ped.Tipo = 'V' ");
            sql.AppendLine(" AND ped.Situacao = 'N' ");
            sql.AppendLine(" AND pedSt.Disponivel = 1 ");
            // Besides the status having Disponivel = 1, status code 2 is excluded directly.
            sql.AppendLine(" AND ped.Status <> 2 ");
            // An empty company list adds no company filter, so orders from every company are
            // included.
            if (_mvFiltros.CodEmpresas.Any()) sql.AppendLine(" AND ped.CodEmpresas in (" + string.Join(",", _mvFiltros.CodEmpresas) + ") ");
            sql.AppendLine(" GROUP BY ped.Cod, ped.Numero, ped.Data, CASE WHEN pedIt.DataEntrega is null THEN ped.DataEntrega ELSE pedIt.DataEntrega END, cli.Descricao ");
            // This matches the culture join added only under the insumos module; grouping by
            // culture splits an order into one row per culture.
            if (_mvFiltros.UtilizaModuloInsumos) sql.Append(", cul.Descricao ");
            return sql.ToString();
        }

        /// <summary>
        /// Future-delivery sales: rows of TAB_ProdutosVendaCompraFutura with Tipo 1, one per
        /// invoice (and per culture with the insumos module), shown with the invoice number and
        /// emission date.
        /// </summary>
        private string RetornaSQLVendaEntregaFutura(string operador)
        {
            var sql = new StringBuilder();
            sql.AppendLine(" SELECT nt.Cod as Cod, ");
            sql.AppendLine(" 'Venda Fut. (" + operador + ")' as Documento, ");
            sql.AppendLine(" 'CL_NotasDetalhe.aspx?Cod=' as URL, ");
            sql.AppendLine(" null as PrevisaoEntrega, ");
            sql.AppendLine(" CONVERT(varchar, nt.NumeroNota) as Numero, ");
            sql.AppendLine(" nt.DataEmissao as DataEmissao, ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.AppendLine(" isnull(cul.Descricao, '') as Cultura, "); else sql.AppendLine(" '' as Cultura, ");
            sql.AppendLine(" isnull(cli.Descricao, '') as Cliente, ");
            // The balance is the net future quantity minus the net quantity already shipped.
            // Example: 100 future, 10 returned, 50 shipped and 5 of those returned give (100 - 10)
            // - (50 - 5) = 45.
            sql.AppendLine(" SUM(vf.QuantidadeFutura - vf.DevolucaoFutura) - SUM(vf.RemessaFutura - vf.DevolucaoRemessaFutura) as Saldo ");
            sql.AppendLine(" FROM TAB_ProdutosVendaCompraFutura vf ");
            sql.AppendLine(" INNER JOIN TAB_Notas nt on nt.Cod = vf.CodNotas ");
            sql.AppendLine(" INNER JOIN TAB_Clientes cli on cli.Cod = nt.CodClientes  ");
            sql.AppendLine(" INNER JOIN TAB_NotasItens ntIt on ntIt.Cod = vf.CodNotasItens  ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.AppendLine(" LEFT JOIN TAB_Culturas cul on cul.Cod = ntIt.CodCulturas ");
            sql.AppendLine(string.Format(" WHERE vf.CodProdutos = {0} ", _mvFiltros.CodProdutos));
            if (_mvFiltros.CodEmpresas.Any()) sql.AppendLine(" AND nt.CodEmpresas in (" + string.Join(",", _mvFiltros.CodEmpresas) + ") ");
            sql.AppendLine(" AND vf.Situacao = 'N' ");
            // Tipo 1 sets this apart from the future-delivery purchase fragment, which reads the
            // same table with Tipo 0.
            sql.AppendLine(" AND vf.Tipo = 1  ");
            sql.AppendLine(" GROUP BY nt.Cod, nt.NumeroNota, nt.DataEmissao, cli.Descricao ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.Append(", cul.Descricao ");

            return sql.ToString();
        }

        /// <summary>
        /// Service orders for the product, one row per order. The balance is the total quantity of
        /// the product on the order, with a missing total shown as 0.
        /// </summary>
        private string RetornaSQLOrdensServicos(string operador)
        {
            var sql = new StringBuilder();
            sql.AppendLine(" SELECT os.Cod as Cod, ");
            sql.AppendLine(" 'O.S. (" + operador + ")' as Documento, ");
            sql.AppendLine(" 'CD_OrdensServicosNew.aspx?Cod=' as URL, ");
            sql.AppendLine(" null as PrevisaoEntrega, ");
            // When a control number is present, Numero shows the order code followed by it.
            // Example: Cod 15 with NumeroControle "A7" gives "15 - NC: A7"; a null or empty
            // control number gives just "15".
            sql.AppendLine(" CASE isnull(os.NumeroControle, '') WHEN '' ");
            sql.AppendLine("   THEN CONVERT(varchar, os.Cod) ");
            sql.AppendLine("   ELSE CONVERT(varchar, os.Cod) + ' - NC: ' + os.NumeroControle ");
            sql.AppendLine(" END as Numero, ");
            sql.AppendLine(" os.DataAbertura as DataEmissao, ");
            sql.AppendLine(" '' as Cultura, ");
            sql.AppendLine(" isnull(cli.Descricao, '') as Cliente, ");
            sql.AppendLine(" isnull(SUM(osProd.Quantidade), 0) as Saldo ");
            sql.AppendLine(" FROM TAB_OrdensServicosNewProdutos as osProd ");
            sql.AppendLine(" INNER JOIN TAB_OrdensServicosNew os ON osProd.CodOrdensServicosNew = os.COD ");
            sql.AppendLine(" INNER JOIN TAB_Produtos prod ON prod.Cod = osProd.CodProdutos ");
            sql.AppendLine(" INNER JOIN TAB_ProdutosGrupos prodGr ON prodGr.Cod = prod.CodProdutosGrupos ");
            sql.AppendLine(" INNER JOIN TAB_Clientes cli on cli.Cod = os.CodClientes ");
            // Products whose group family is '09' are left out, and a null family is treated as an
            // empty string so it still passes this test.
            sql.AppendLine(" WHERE isnull(prodGr.Familia, '') <> '09' ");
            sql.AppendLine(string.Format(" AND (prod.Cod = {0}) ", _mvFiltros.CodProdutos));
            sql.AppendLine(" AND (NOT os.SITUACAO = 'C') ");
            // Only orders whose status is flagged AtualizaEstoqueDisponivel count, and cancelled
            // orders (Situacao 'C') are excluded on the line above.
            sql.AppendLine(" AND (os.CodOrdensServicosNewStatus in (SELECT Cod FROM TAB_OrdensServicosNewStatus WHERE AtualizaEstoqueDisponivel = 1)) ");
            if (_mvFiltros.CodEmpresas.Any()) sql.AppendLine(" AND (os.CodEmpresas in (" + string.Join(",", _mvFiltros.CodEmpresas) + ")) ");
            // The Numero CASE is repeated in GROUP BY because SQL Server cannot group by a
            // select-list alias.
            sql.AppendLine(" GROUP BY os.Cod, CASE isnull(os.NumeroControle, '') WHEN '' THEN CONVERT(varchar, os.Cod) ELSE CONVERT(varchar, os.Cod) + ' - NC: ' + os.NumeroControle END, os.DataAbertura, cli.Descricao ");

            return sql.ToString();
        }

        /// <summary>
        /// Pre-sales for the product, one row per pre-sale (and per culture with the insumos
        /// module). Numero is the pre-sale code and the balance is the total item quantity.
        /// </summary>
        private string RetornaSQLPreVenda(string operador)
        {
            var sql = new StringBuilder();
            sql.AppendLine(" SELECT pre.Cod as Cod, ");
            sql.AppendLine(" 'Pré-Venda (" + operador + ")' as Documento, ");
            sql.AppendLine(" 'CD_PreVenda.aspx?Cod=' as URL, ");
            sql.AppendLine(" null as PrevisaoEntrega, ");
            sql.AppendLine(" CONVERT(varchar, pre.Cod) as Numero, ");
            sql.AppendLine(" pre.Data as DataEmissao, ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.AppendLine(" isnull(cul.Descricao, '') as Cultura, "); else sql.AppendLine(" '' as Cultura, ");
            sql.AppendLine(" isnull(cli.Descricao, '') as Cliente, ");
            sql.AppendLine(" isnull(SUM(preIt.Quantidade), 0) AS Saldo ");
            sql.AppendLine(" FROM TAB_PreVendaItens preIt ");
            sql.AppendLine(" INNER JOIN TAB_PreVenda pre ON preIt.CodPreVenda = pre.Cod ");
            sql.AppendLine(" INNER JOIN TAB_Clientes cli on cli.Cod = pre.codClientes ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.AppendLine(" LEFT JOIN TAB_Culturas cul on cul.Cod = preIt.CodCulturas ");
            sql.AppendLine(string.Format(" WHERE preIt.CodProdutos = {0} ", _mvFiltros.CodProdutos));
            // Only pre-sales whose configured status has Disponivel = 1 count; a null Disponivel
            // is treated as 0 and excluded.
            sql.AppendLine(" AND pre.Status in (SELECT Cod FROM TAB_PreVendaConfiguradorStatus WHERE isnull(Disponivel, 0) = 1) ");
            // The company is taken from the item, and the pre-sale header is used when the item's
            // company is 0 or null. Example: an item with CodEmpresas 0 on a header with company 3
            // is matched against 3.
            if (_mvFiltros.CodEmpresas.Any()) sql.AppendLine(" AND isnull(nullif(preIt.CodEmpresas, 0), pre.CodEmpresas) in (" + string.Join(",", _mvFiltros.CodEmpresas) + ")");
            sql.AppendLine(" AND pre.Situacao = 'N' ");
            sql.AppendLine(" GROUP BY pre.Cod, pre.Data, cli.Descricao ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.Append(", cul.Descricao ");

            return sql.ToString();
        }

        /// <summary>
        /// Purchase orders; same shape and balance rule as the sales order fragment, but with Tipo
        /// 'C'.
        /// </summary>
        private string RetornaSQLPedidoCompra(string operador)
        {
            var sql = new StringBuilder();
            sql.AppendLine(" SELECT ped.Cod as Cod, ");
            sql.AppendLine(" 'Ped. Compra (" + operador + ")' as Documento, ");
            sql.AppendLine(" 'CD_Pedidos.aspx?Cod=' as URL, ");
            sql.AppendLine(" CASE WHEN pedIt.DataEntrega is null THEN ped.DataEntrega ELSE pedIt.DataEntrega END PrevisaoEntrega, ");
            sql.AppendLine(" CONVERT(varchar, ped.Numero) as Numero, ");
            sql.AppendLine(" ped.Data as DataEmissao, ");
            if(_mvFiltros.UtilizaModuloInsumos) sql.AppendLine(" isnull(cul.Descricao, '') as Cultura, "); else sql.AppendLine(" '' as Cultura, ");
            sql.AppendLine(" isnull(cli.Descricao, '') as Cliente, ");
            sql.AppendLine(" SUM(pedIt.Quantidade - isnull(pedIt.QuantidadeEntregue, 0)) as Saldo ");
            sql.AppendLine(" FROM TAB_PedidosItens pedIt ");
            sql.AppendLine(" INNER JOIN TAB_Pedidos ped ON ped.Cod = pedIt.CodPedidos ");
            sql.AppendLine(" INNER JOIN TAB_PedidosStatus pedSt on pedSt.Cod = ped.Status ");
            sql.AppendLine(" INNER JOIN TAB_Clientes cli on cli.Cod = ped.CodClientes ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.AppendLine(" LEFT JOIN TAB_Culturas cul on cul.Cod = pedIt.CodCulturas ");
            sql.AppendLine(string.Format(" WHERE pedIt.CodProdutos = {0} ", _mvFiltros.CodProdutos));
            // Tipo 'C' selects purchase orders from the same TAB_Pedidos table that the sales
            // fragment reads with 'V'.
            sql.AppendLine(" AND ped.Tipo = 'C' ");
            sql.AppendLine(" AND ped.Situacao = 'N' ");
            sql.AppendLine(" AND pedSt.Disponivel = 1 ");
            sql.AppendLine(" AND ped.Status <> 2 ");
            if (_mvFiltros.CodEmpresas.Any()) sql.AppendLine(" AND ped.CodEmpresas in (" + string.Join(",", _mvFiltros.CodEmpresas) + ") ");
            sql.AppendLine(" GROUP BY ped.Cod, ped.Numero, ped.Data, CASE WHEN pedIt.DataEntrega is null THEN ped.DataEntrega ELSE pedIt.DataEntrega END, cli.Descricao ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.Append(", cul.Descricao ");

            return sql.ToString();
        }

        /// <summary>
        /// Future-delivery purchases: same table and balance formula as future-delivery sales, with
        /// Tipo 0.
        /// </summary>
        private string RetornaSQLCompraEntregaFutura(string operador)
        {
            var sql = new StringBuilder();
            sql.AppendLine(" SELECT nt.Cod as Cod, ");
            sql.AppendLine(" 'Compra Fut. (" + operador + ")' as Documento, ");
            sql.AppendLine(" 'CL_NotasDetalhe.aspx?Cod=' as URL, ");
            sql.AppendLine(" null as PrevisaoEntrega, ");
            sql.AppendLine(" CONVERT(varchar, nt.NumeroNota) as Numero, ");
            sql.AppendLine(" nt.DataEmissao as DataEmissao, ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.AppendLine(" isnull(cul.Descricao, '') as Cultura, "); else sql.AppendLine(" '' as Cultura, ");
            sql.AppendLine(" isnull(cli.Descricao, '') as Cliente, ");
            // Same net calculation as for future sales: the future quantity less its returns,
            // minus the shipped quantity less its returns.
            sql.AppendLine(" SUM(vf.QuantidadeFutura - vf.DevolucaoFutura) - SUM(vf.RemessaFutura - vf.DevolucaoRemessaFutura) as Saldo ");
            sql.AppendLine(" FROM TAB_ProdutosVendaCompraFutura vf ");
            sql.AppendLine(" INNER JOIN TAB_Notas nt on nt.Cod = vf.CodNotas ");
            sql.AppendLine(" INNER JOIN TAB_NotasItens it on it.Cod = vf.CodNotasItens ");
            sql.AppendLine(" INNER JOIN TAB_Clientes cli on cli.Cod = nt.CodClientes  ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.AppendLine(" LEFT JOIN TAB_Culturas cul on cul.Cod = it.CodCulturas ");
            sql.AppendLine(string.Format(" WHERE vf.CodProdutos = {0} ", _mvFiltros.CodProdutos));
            if (_mvFiltros.CodEmpresas.Any()) sql.AppendLine(" AND nt.CodEmpresas in (" + string.Join(",", _mvFiltros.CodEmpresas) + ") ");
            sql.AppendLine(" AND vf.Situacao = 'N' ");
            sql.AppendLine(" AND vf.Tipo = 0 ");
            sql.AppendLine(" GROUP BY nt.Cod, nt.NumeroNota, nt.DataEmissao, cli.Descricao ");
            if (_mvFiltros.UtilizaModuloInsumos) sql.Append(", cul.Descricao ");

            return sql.ToString();
        }

        /// <summary>
        /// Production records whose finished product is this product, one row each with no
        /// grouping. The balance is the finished quantity, with null shown as 0.
        /// </summary>
        private string RetornaSQLProducao(string operador)
        {
            var sql = new StringBuilder();
            sql.AppendLine(" SELECT pro.cod as Cod, ");
            sql.AppendLine(" 'Produção (" + operador + ")' as Documento, ");
            sql.AppendLine(" 'CD_ProdutosProducao.aspx?Cod=' as URL, ");
            sql.AppendLine(" null as PrevisaoEntrega, ");
            sql.AppendLine(" CONVERT(varchar, pro.cod) as Numero, ");
            sql.AppendLine(" pro.Data as DataEmissao, ");
            sql.AppendLine(" '' as Cultura, ");
            sql.AppendLine(" isnull(cli.Descricao, '') as Cliente, ");
            sql.AppendLine(" isnull(pro.QuantidadeProdutoPronto, 0) as Saldo ");
            sql.AppendLine(" FROM TAB_Producao pro ");
            // LEFT JOIN keeps productions without a client; Cliente then comes out as an empty
            // string.
            sql.AppendLine(" LEFT JOIN TAB_Clientes cli on cli.Cod = pro.CodClientes  ");
            sql.AppendLine(string.Format(" WHERE pro.CodProdutoPronto = {0} ", _mvFiltros.CodProdutos));
            // Productions with status code 2 are left out.
            sql.AppendLine(" AND pro.CodProducaoStatus <> 2 ");
            if (_mvFiltros.CodEmpresas.Any()) sql.AppendLine(" AND pro.CodEmpresas in (" + string.Join(",", _mvFiltros.CodEmpresas) + ") ");

            return sql.ToString();
        }

        /// <summary>
        /// Productions from TAB_Producoes in two parts: the product as the item to be produced, and
        /// the product as a component consumed.
        /// </summary>
        private string RetornaSQLProducoes(string operador)
        {
            var sql = new StringBuilder();
            sql.AppendLine(" SELECT pro.Cod as Cod, ");
            sql.AppendLine(" 'Produções (" + operador + ")' as Documento, ");
            sql.AppendLine(" 'CD_Producoes.aspx?Cod=' as URL, ");
            sql.AppendLine(" null as PrevisaoEntrega, ");
            sql.AppendLine(" CONVERT(varchar, pro.Cod) as Numero, ");
            sql.AppendLine(" pro.DataAbertura as DataEmissao, ");
            sql.AppendLine(" '' as Cultura, ");
            sql.AppendLine(" isnull(cli.Descricao, '') as Cliente, ");
            sql.AppendLine(" isnull(pro.Quantidade, 0) as Saldo ");
            sql.AppendLine(" FROM TAB_Producoes pro ");
            sql.AppendLine(" INNER JOIN TAB_ProducoesStatus proSt on pro.CodProducoesStatus = proSt.Cod ");
            sql.AppendLine(" LEFT JOIN TAB_Clientes cli on cli.Cod = pro.CodClientes  ");
            sql.AppendLine(string.Format(" WHERE pro.CodProdutos = {0} ", _mvFiltros.CodProdutos));
            sql.AppendLine(" AND pro.Situacao = 'N' ");
            // The first SELECT counts the planned quantity only when the status is flagged to
            // update the available stock of the product to be produced; a null flag counts as off.
            // Status 1 is also excluded.
            sql.AppendLine(" AND isnull(proSt.AtualizarEstoqueDisponivelProdutoASerProduzido, 0) = 1 ");
            sql.AppendLine(" AND pro.CodProducoesStatus <> 1 ");
            if (_mvFiltros.CodEmpresas.Any()) sql.AppendLine(" AND pro.CodEmpresas in (" + string.Join(",", _mvFiltros.CodEmpresas) + ") ");

            // This UNION ALL sits inside the fragment, so CarregaDados still adds only one
            // separator before the whole Producoes block.
            sql.AppendLine(" UNION ALL ");

            sql.AppendLine(" SELECT pro.Cod as Cod, ");
            // The component part always uses the fixed label "(-)" instead of the formula's
            // operator, and it sums the component quantities per production.
            sql.AppendLine(" 'Produções (-)' as Documento, ");
            sql.AppendLine(" 'CD_Producoes.aspx?Cod=' as URL, ");
            sql.AppendLine(" null as PrevisaoEntrega, ");
            sql.AppendLine(" CONVERT(varchar, pro.Cod) as Numero, ");
            sql.AppendLine(" pro.DataAbertura as DataEmissao, ");
            sql.AppendLine(" '' as Cultura, ");
            sql.AppendLine(" isnull(cli.Descricao, '') as Cliente, ");
            sql.AppendLine(" SUM(isnull(pc.Quantidade, 0)) as Saldo ");
            sql.AppendLine(" FROM TAB_ProducoesComponentes pc ");
            sql.AppendLine(" INNER JOIN TAB_Producoes pro on pro.Cod = pc.CodProducoes ");
            sql.AppendLine(" INNER JOIN TAB_ProducoesStatus proSt on pro.CodProducoesStatus = proSt.Cod ");
            sql.AppendLine(" LEFT JOIN TAB_Clientes cli on cli.Cod = pro.CodClientes  ");
            sql.AppendLine(string.Format(" WHERE pc.CodProdutos = {0} ", _mvFiltros.CodProdutos));
            sql.AppendLine(" AND pro.Situacao = 'N' ");
            // Component rows use a separate status flag, so one status can count the produced item
            // without counting its components, or the other way round.
            sql.AppendLine(" AND isnull(proSt.AtualizarEstoqueDisponivelComponentes, 0) = 1 ");
            sql.AppendLine(" AND pro.CodProducoesStatus <> 1 ");
            if (_mvFiltros.CodEmpresas.Any()) sql.AppendLine(" AND pro.CodEmpresas in (" + string.Join(",", _mvFiltros.CodEmpresas) + ") ");
            sql.AppendLine(" GROUP BY pro.Cod, pro.DataAbertura, cli.Descricao ");

            return sql.ToString();
        }

        /// <summary>
        /// Seed productions containing the product, one row per production. The balance is the sum
        /// of stage movements from stages flagged AtualizaDisponivel.
        /// </summary>
        private string RetornaSQLProducoesSementes(string operador)
        {
            var sql = new StringBuilder();
            sql.AppendLine(" SELECT ps.Cod as Cod, ");
            sql.AppendLine(" 'Prod. Sem. (" + operador + ")' as Documento, ");
            sql.AppendLine(" 'CD_ProducoesSementes.aspx?Cod=' as URL, ");
            sql.AppendLine(" null as PrevisaoEntrega, ");
            sql.AppendLine(" CONVERT(varchar, ps.Cod) as Numero, ");
            sql.AppendLine(" ps.DataCriacao as DataEmissao, ");
            sql.AppendLine(" '' as Cultura, ");
            sql.AppendLine(" isnull(cli.Descricao, '') as Cliente, ");
            // Stage rows of Tipo 'E' add their quantity and every other Tipo subtracts it.
            // Example: E 10 and another type 3 give 7.
            sql.AppendLine(" SUM(CASE WHEN et.Tipo = 'E' THEN et.Quantidade ELSE et.Quantidade * -1 END) as Saldo "); 
            sql.AppendLine(" FROM TAB_ProducoesSementesItensEtapas et ");
            sql.AppendLine(" INNER JOIN TAB_ProducoesSementesItens psit on psit.Cod = et.CodProducoesSementesItens ");
            sql.AppendLine(" INNER JOIN TAB_ProducoesSementes ps on ps.Cod = psit.CodProducoesSementes ");
            sql.AppendLine(" LEFT JOIN TAB_Clientes cli on cli.Cod = ps.CodClientes  ");
            sql.AppendLine(string.Format(" WHERE psit.CodProdutos = {0}", _mvFiltros.CodProdutos));
            if (_mvFiltros.CodEmpresas.Any()) sql.AppendLine("  AND ps.CodEmpresas in (" + string.Join(",", _mvFiltros.CodEmpresas) + ") ");
            sql.AppendLine(" AND et.CodProducoesSementesEtapas in (SELECT Cod From TAB_ProducoesSementesEtapas WHERE AtualizaDisponivel = 1) ");
            sql.AppendLine(" AND ps.Situacao = 'N' ");
            sql.AppendLine(" GROUP BY ps.Cod, ps.DataCriacao, cli.Descricao ");
            // Productions whose net stage balance is zero or negative are dropped here, before the
            // outer Saldo filter.
            sql.AppendLine(" HAVING SUM(CASE WHEN et.Tipo = 'E' THEN et.Quantidade ELSE et.Quantidade * -1 END) > 0 ");
            return sql.ToString();
        }

        /// <summary>
        /// Adds a UNION ALL line only after the first fragment, so the CTE never starts with a
        /// separator. Calling it on an empty builder does nothing.
        /// </summary>
        private void AdicionaUnionAll(StringBuilder sql)
        {
            if (!string.IsNullOrWhiteSpace(sql.ToString()))
                sql.AppendLine(" UNION ALL ");
        }
    }
}
