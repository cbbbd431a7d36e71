/*
 * Builds a stock-tracking report per product and customer: it filters a view of customer-reported
 * stock, groups the rows either by product and customer or also by seller, sums net sales before
 * and after each stock date, and hands the result to a ReportViewer. GerarRelatorio drives the
 * flow: it stores the filters in a field, calls CarregarDados and then MontaFiltros, and only then
 * configures the viewer. The two grouping methods and MontaFiltros read the stored filters rather
 * than a parameter, so that field must be set before they run. The viewer either renders into the
 * UpdatePanel or returns bytes, and it asks for the filter subreport data through a callback.
 */
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelSellOut;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using System.Linq.Expressions;
using System.ComponentModel.DataAnnotations;
using Evvavex.Util;
using LinqKit;

namespace Jalritor.ERP.Dominio.Relatorios.SellOut.AcompanhamentoEstoquesClientes
{
    public partial class AcompanhamentoEstoquesClientes
    {
        /// <summary>
        /// Panel handed to ReportViewer.Gerar when the report is rendered on the page; GerarBytes
        /// never uses it.
        /// </summary>
        private UpdatePanel upp;

        /// <summary>
        /// Set at the start of GerarRelatorio and read later by MontaFiltros and both MontaDados
        /// methods, which use its DataFinal as a fallback cutoff date.
        /// </summary>
        private FiltrosAcompanhamentoEstoquesClientes filtrosAcompanhamentoEstoquesClientes;

        /// <summary>
        /// Data source for the per-customer layout; the viewer uses it only when AgruparPorVendedor
        /// is false.
        /// </summary>
        private List<MV_AcompanhamentoEstoquesClientes> valoresAcompanhmentoEstoquesClientes;

        /// <summary>
        /// Data source for the per-seller layout; the viewer uses it only when AgruparPorVendedor
        /// is true.
        /// </summary>
        private List<MV_AcompanhamentoEstoquesClientesVendedores> valoresAcompanhmentoEstoquesClientesVendedores;

        /// <summary>
        /// Label and value pairs for the "Filtro" subreport, rebuilt on every MontaFiltros call and
        /// read later by the subreport callback.
        /// </summary>
        private List<Filtro> listaFiltros;

        private DataBaseEntities db = null;
        /// <summary>
        /// Uses the caller's context when one is passed, so the report can share it; otherwise it
        /// opens its own DataBaseEntities.
        /// </summary>
        public AcompanhamentoEstoquesClientes(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;
        }

        public void Gerar(FiltrosAcompanhamentoEstoquesClientes filtros)
        {
            GerarRelatorio(filtros).Gerar(upp);
        }

        public byte[] GerarBytes(FiltrosAcompanhamentoEstoquesClientes filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        /// <summary>
        /// The order matters: the filters field has to be in place before CarregarDados and
        /// MontaFiltros run, because both read it, and the value lists have to be filled before
        /// they are attached as data sources.
        /// </summary>
        private ReportViewer GerarRelatorio(FiltrosAcompanhamentoEstoquesClientes filtros)
        {
            filtrosAcompanhamentoEstoquesClientes = filtros;

            CarregarDados();
            MontaFiltros();

            var reportViewer = new ReportViewer();

            // Only one layout and one data source are attached per run; the name passed to
            // ReportDataSource has to match the dataset name inside the chosen report definition.
            if (filtros.AgruparPorVendedor)
            {
                reportViewer.ReportDefinition = Rec_AcompanhamentoEstoquesClientes.RelatorioAcompanhamentoEstoquesClientesVendedores;
                reportViewer.ReportDataSource.Add(new ReportDataSource("MV_AcompanhamentoEstoquesClientesVendedores", valoresAcompanhmentoEstoquesClientesVendedores));
            }
            else
            {
                reportViewer.ReportDefinition = Rec_AcompanhamentoEstoquesClientes.RelatorioAcompanhamentoEstoquesClientes;
                reportViewer.ReportDataSource.Add(new ReportDataSource("MV_AcompanhamentoEstoquesClientes", valoresAcompanhmentoEstoquesClientes));
            }

            // The subreport is registered under the name "Filtro", which is the ReportPath that
            // LocalReport_SubreportProcessing checks for.
            reportViewer.SubreportDefinition.Add(new SubreportDefinition("Filtro", Rec_Filtro.Filtro));
            reportViewer.SubreportProcessing = LocalReport_SubreportProcessing;
            reportViewer.ModoImpressao = filtros.ModoImpressao;
            // Falls back to company 1 for the logo when the session company code is not positive,
            // so a code of 0 prints company 1's logo.
            reportViewer.CodEmpresaLogo = db.SessionUser.CodEmpresa.Int() > 0 ? db.SessionUser.CodEmpresa.Int() : 1;

            return reportViewer;
        }

        /// <summary>
        /// The report engine raises this for each subreport it renders; only the "Filtro" path gets
        /// data, and that data is the list MontaFiltros built earlier.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, Microsoft.Reporting.WebForms.SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", listaFiltros));
            }
        }

        /// <summary>
        /// Works in three stages. The first two Selects form one database query, and the last
        /// Select runs in memory after the first ToList. Each product and customer pair gives one
        /// row; descriptive columns take the first value in the group, while seller codes and names
        /// are collected as distinct lists, with a null code becoming 0.
        /// </summary>
        private List<MV_AcompanhamentoEstoquesClientes> MontaDadosPorCliente(IQueryable<sellout_View_ProdutosEstoqueClientes> queryProdutosEstoqueClientes, IQueryable<MV_VendasAcompanhamentoEstoquesClientes> queryVendas)
        {
            return queryProdutosEstoqueClientes
                    .GroupBy(est => new { est.CodProdutos, est.CodClientes })
                    .Select(g => new MV_AcompanhamentoEstoquesClientes
                    {
                        CodProdutos = g.Key.CodProdutos,
                        Produto = g.Select(est => est.Produto).FirstOrDefault(),
                        CodClientes = g.Key.CodClientes,
                        Cliente = g.Select(est => est.Cliente).FirstOrDefault(),
                        Cidade = g.Select(est => est.Cidade).FirstOrDefault(),
                        CodProdutosGrupos = g.Select(est => est.CodProdutosGrupos ?? 0).FirstOrDefault(),
                        ProdutosGrupos = g.Select(est => est.ProdutosGrupos).FirstOrDefault(),
                        CodVendedor = g.Select(est => est.CodVendedor ?? 0).Distinct().ToList(),
                        Vendedor = g.Select(est => est.Vendedor).Distinct().ToList(),
                        QuantidadeVendas = 0,
                        EstoqueInformado = g.Select(est => est.EstoqueInformado).FirstOrDefault(),
                        DataEstoque = g.Select(est => est.DataEstoque).FirstOrDefault(),
                        VendasApos = 0
                    }).Select(est => new MV_AcompanhamentoEstoquesClientes
                    {
                        CodProdutos = est.CodProdutos,
                        Produto = est.Produto,
                        CodClientes = est.CodClientes,
                        Cliente = est.Cliente,
                        Cidade = est.Cidade,
                        CodProdutosGrupos = est.CodProdutosGrupos,
                        ProdutosGrupos = est.ProdutosGrupos,
                        CodVendedor = est.CodVendedor,
                        Vendedor = est.Vendedor,
                        QuantidadeVendas = queryVendas
                            .Where(v => v.CodProdutos == est.CodProdutos
                                && v.CodClientes == est.CodClientes
                                && v.DataEmissao <= (est.DataEstoque ?? filtrosAcompanhamentoEstoquesClientes.DataFinal))
                            .Select(v => new { Vendas = (decimal?)(v.Compras - v.Devolucoes) })
                            .Sum(x => x.Vendas) ?? 0,
                        EstoqueInformado = est.EstoqueInformado,
                        DataEstoque = est.DataEstoque,
                        VendasApos = est.DataEstoque.HasValue
                            ? (queryVendas
                                .Where(v => v.CodProdutos == est.CodProdutos
                                    && v.CodClientes == est.CodClientes
                                    && v.DataEmissao > est.DataEstoque)
                                .Select(v => new { Vendas = (decimal?)(v.Compras - v.Devolucoes) })
                                .Sum(x => x.Vendas) ?? 0)
                            : 0
                    }).ToList().Select(est => new MV_AcompanhamentoEstoquesClientes()
                    {
                        CodProdutos = est.CodProdutos,
                        Produto = est.Produto,
                        CodClientes = est.CodClientes,
                        Cliente = est.Cliente,
                        Cidade = est.Cidade,
                        CodProdutosGrupos = est.CodProdutosGrupos,
                        ProdutosGrupos = est.ProdutosGrupos,
                        CodVendedor = est.CodVendedor,
                        CodVendedores = string.Join(", ", est.CodVendedor),
                        Vendedor = est.Vendedor,
                        Vendedores = string.Join(", ", est.Vendedor),
                        QuantidadeVendas = est.QuantidadeVendas,
                        EstoqueInformado = est.EstoqueInformado,
                        DataEstoque = est.DataEstoque,
                        VendasApos = est.VendasApos
                    }).ToList();
        }

        /// <summary>
        /// Same pipeline as MontaDadosPorCliente, but seller code and name are part of the group
        /// key. A product and customer pair with two sellers therefore produces two rows. A null
        /// seller code becomes 0, and an empty or null name becomes "Sem Vendedor Informado".
        /// </summary>
        private List<MV_AcompanhamentoEstoquesClientesVendedores> MontaDadosPorVendedor(IQueryable<sellout_View_ProdutosEstoqueClientes> queryProdutosEstoqueClientes, IQueryable<MV_VendasAcompanhamentoEstoquesClientes> queryVendas)
        {
            return queryProdutosEstoqueClientes
                    .GroupBy(est => new { est.CodProdutos, est.CodClientes, est.CodVendedor, est.Vendedor })
                    .Select(g => new MV_AcompanhamentoEstoquesClientesVendedores
                    {
                        CodProdutos = g.Key.CodProdutos,
                        Produto = g.Select(est => est.Produto).FirstOrDefault(),
                        CodClientes = g.Key.CodClientes,
                        Cliente = g.Select(est => est.Cliente).FirstOrDefault(),
                        Cidade = g.Select(est => est.Cidade).FirstOrDefault(),
                        CodProdutosGrupos = g.Select(est => est.CodProdutosGrupos ?? 0).FirstOrDefault(),
                        ProdutosGrupos = g.Select(est => est.ProdutosGrupos).FirstOrDefault(),
                        CodVendedor = g.Key.CodVendedor ?? 0,
                        Vendedor = (string.IsNullOrEmpty(g.Key.Vendedor) ? "Sem Vendedor Informado" : g.Key.Vendedor),
                        QuantidadeVendas = 0,
                        EstoqueInformado = g.Select(est => est.EstoqueInformado).FirstOrDefault(),
                        DataEstoque = g.Select(est => est.DataEstoque).FirstOrDefault(),
                        VendasApos = 0
                    }).Select(est => new MV_AcompanhamentoEstoquesClientesVendedores
                    {
                        CodProdutos = est.CodProdutos,
                        Produto = est.Produto,
                        CodClientes = est.CodClientes,
                        Cliente = est.Cliente,
                        Cidade = est.Cidade,
                        CodProdutosGrupos = est.CodProdutosGrupos,
                        ProdutosGrupos = est.ProdutosGrupos,
                        CodVendedor = est.CodVendedor,
                        Vendedor = est.Vendedor,
                        QuantidadeVendas = queryVendas
                            .Where(v => v.CodProdutos == est.CodProdutos
                                && v.CodClientes == est.CodClientes
                                && v.CodVendedor == est.CodVendedor
                                && v.DataEmissao <= (est.DataEstoque ?? filtrosAcompanhamentoEstoquesClientes.DataFinal))
                            .Select(v => new { Vendas = (decimal?)(v.Compras - v.Devolucoes) })
                            .Sum(x => x.Vendas) ?? 0,
                        EstoqueInformado = est.EstoqueInformado,
                        DataEstoque = est.DataEstoque,
                        VendasApos = est.DataEstoque.HasValue
                            ? (queryVendas
                                .Where(v => v.CodProdutos == est.CodProdutos
                                    && v.CodClientes == est.CodClientes
                                    && v.CodVendedor == est.CodVendedor
                                    && v.DataEmissao > est.DataEstoque)
                                .Select(v => new { Vendas = (decimal?)(v.Compras - v.Devolucoes) })
                                .Sum(x => x.Vendas) ?? 0)
                            : 0
                    }).ToList().Select(est => new MV_AcompanhamentoEstoquesClientesVendedores()
                    {
                        CodProdutos = est.CodProdutos,
                        Produto = est.Produto,
                        CodClientes = est.CodClientes,
                        Cliente = est.Cliente,
                        Cidade = est.Cidade,
                        CodProdutosGrupos = est.CodProdutosGrupos,
                        ProdutosGrupos = est.ProdutosGrupos,
                        CodVendedor = est.CodVendedor,
                        Vendedor = est.Vendedor,
                        QuantidadeVendas = est.QuantidadeVendas,
                        EstoqueInformado = est.EstoqueInformado,
                        DataEstoque = est.DataEstoque,
                        VendasApos = est.VendasApos
                    }).ToList();
        }

        /// <summary>
        /// Adds an entry only for criteria that are actually set. The product check uses the single
        /// CodProdutos code, while the printed text joins the Produtos list. Each date range is
        /// added when either of its bounds exists, and the Filtro type receives the two dates to
        /// format.
        /// </summary>
        private void MontaFiltros()
        {
            listaFiltros = new List<Filtro>();

            if (filtrosAcompanhamentoEstoquesClientes.CodClientes.Count > 0)
            {
                listaFiltros.Add(new Filtro("Cliente:", string.Join(",", filtrosAcompanhamentoEstoquesClientes.Clientes)));
            }
            if (filtrosAcompanhamentoEstoquesClientes.CodProdutos > 0)
            {
                listaFiltros.Add(new Filtro("Produto:", string.Join(",", filtrosAcompanhamentoEstoquesClientes.Produtos)));
            }
            if (filtrosAcompanhamentoEstoquesClientes.CodProdutosGrupos.Count > 0)
            {
                listaFiltros.Add(new Filtro("Grupo(s) de Produtos:", string.Join(",", filtrosAcompanhamentoEstoquesClientes.ProdutosGrupos)));
            }
            if (filtrosAcompanhamentoEstoquesClientes.CodVendedor.Count > 0)
            {
                listaFiltros.Add(new Filtro("Vendedor:", string.Join(",", filtrosAcompanhamentoEstoquesClientes.Vendedor)));
            }
            if (filtrosAcompanhamentoEstoquesClientes.ApenasComEstoqueInformado)
            {
                listaFiltros.Add(new Filtro("Estoque do Cliente:", "Somente produtos com estoque informado maior que zero"));
            }
            if (filtrosAcompanhamentoEstoquesClientes.DataInicial.HasValue || filtrosAcompanhamentoEstoquesClientes.DataFinal.HasValue)
            {
                listaFiltros.Add(new Filtro("Período da Movimentação de Vendas:", filtrosAcompanhamentoEstoquesClientes.DataInicial, filtrosAcompanhamentoEstoquesClientes.DataFinal));
            }
            if (filtrosAcompanhamentoEstoquesClientes.DataInicialEstoqueCliente.HasValue || filtrosAcompanhamentoEstoquesClientes.DataFinalEstoqueCliente.HasValue)
            {
                listaFiltros.Add(new Filtro("Período do Estoque Informado pelo Cliente:", filtrosAcompanhamentoEstoquesClientes.DataInicialEstoqueCliente, filtrosAcompanhamentoEstoquesClientes.DataFinalEstoqueCliente));
            }
        }

        /// <summary>
        /// Returns a query that has not been run yet. Callers can compose it further or pass it to
        /// the MontaDados methods as the grouping source.
        /// </summary>
        public IQueryable<sellout_View_ProdutosEstoqueClientes> CarregaDadosView(FiltrosAcompanhamentoEstoquesClientes filtros)
        {
            var query = db.sellout_View_ProdutosEstoqueClientes.Select(p => p);

            // Starts from an always-true predicate so that each active criterion can be ANDed in.
            // If no criterion is active, every row of the view is kept.
            var predicate = PredicateBuilder.True<sellout_View_ProdutosEstoqueClientes>();

            //=== Cliente
            if (filtros.CodClientes.Count > 0)
                predicate = predicate.And(x => (filtros.CodClientes.Contains(x.CodClientes)));

            //=== Categorias dos Clientes
            if (filtros.CodClientesCategoria.Count > 0)
                predicate = predicate.And(x => (filtros.CodClientesCategoria.Contains(x.CodClientesCategoria ?? 0)));

            //=== Produto
            if (filtros.CodProdutos > 0)
                predicate = predicate.And(x => (x.CodProdutos == filtros.CodProdutos));

            //=== Grupo de Produtos
            if (filtros.CodProdutosGrupos.Count > 0)
                predicate = predicate.And(x => (filtros.CodProdutosGrupos.Contains(x.CodProdutosGrupos ?? 0)));

            //=== Vendedores
            if (filtros.CodVendedor.Count > 0)
                predicate = predicate.And(x => (filtros.CodVendedor.Contains(x.CodVendedor ?? 0)));

            //=== Apenas Com Estoque Informado
            if(filtros.ApenasComEstoqueInformado)
                predicate = predicate.And(x => x.EstoqueInformado > 0);

            //=== Periodo Data Estoque
            if (filtros.DataInicialEstoqueCliente.HasValue)
                predicate = predicate.And(x => x.DataEstoque >= filtros.DataInicialEstoqueCliente);

            if (filtros.DataFinalEstoqueCliente.HasValue)
                predicate = predicate.And(x => x.DataEstoque <= filtros.DataFinalEstoqueCliente);

            // AsExpandable is LinqKit's hook that expands the combined predicate into a plain
            // expression the query provider can translate.
            query = query.AsExpandable().Where(predicate);

            // Sorts by product group name and then by product name; this ordering carries into the
            // grouping queries built from this query.
            query = query.OrderBy(x => x.ProdutosGrupos).ThenBy(x => x.Produto);

            return query;
        }
    }
}
