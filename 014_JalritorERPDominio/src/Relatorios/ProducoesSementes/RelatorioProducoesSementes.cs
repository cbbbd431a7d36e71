/*
 * Builds the data for the seed production report and renders it, with subreports for items, steps,
 * inputs and the applied filters. Gerar and GerarBytes both go through GerarRelatorio, which
 * stores the filters, loads the productions and all their items into the instance fields, and
 * builds the filter list. It then registers the report and subreport definitions and sets a
 * handler that feeds each subreport from those fields. Because the fields are shared,
 * RetornaDadosInsumos with a code of zero needs producoesSementes to be loaded first.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util;
using System.Web.UI;
using Jalritor.ERP.Dominio.Relatorios.ProducoesSementes.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Repositorio;
using Microsoft.Reporting.WebForms;
using System;
using System.Data.Entity;
using LinqKit;

namespace Jalritor.ERP.Dominio.Relatorios.ProducoesSementes
{
    /// <summary>
    /// Classe para gerar o relatório de ProducoesSementes.
    /// </summary>
    public partial class RelatorioProducoesSementes
    {
        /// <summary>
        /// Panel that Gerar renders the finished report into.
        /// </summary>
        private UpdatePanel upp;
        private Relatorios.ProducoesSementes.ModelView.FiltrosProducoesSementes filtros;
        /// <summary>
        /// Filled by GerarRelatorio and read later by the subreport handler and
        /// RetornaDadosInsumos, so it outlives a single call.
        /// </summary>
        private List<Relatorios.ProducoesSementes.ModelView.MV_ProducoesSementes> producoesSementes;
        private List<Relatorios.ProducoesSementes.ModelView.MV_ProducoesSementesItens> producoesSementesItens;
        private List<Relatorios.ProducoesSementes.ModelView.MV_ProducoesSementesInsumos> producoesSementesInsumos;
        private List<Relatorios.Filtros.Filtro> listFiltro;
        /// <summary>
        /// Shared context used by every query in the class.
        /// </summary>
        private DataBaseEntities db = null;

        /// <summary>
        /// Construtor
        /// </summary>
        /// <param name="upp">UpdatePanel da aplicação</param>
        /// <param name="db">Entities</param>
        public RelatorioProducoesSementes(UpdatePanel upp, DataBaseEntities db = null)
        {
            // Reuses a context passed in by the caller, so queries can share it; otherwise the
            // class creates its own.
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;
        }

        /// <summary>
        /// Retorna os dados do relatório de ProducoesSementes para tela.
        /// </summary>
        /// <param name="filtros">Filtros do relatório.</param>
        /// <returns>IQueryable RelatorioProducoesSementes</returns>
        public IQueryable<Relatorios.ProducoesSementes.ModelView.MV_ProducoesSementes> RetornaDadosTela(Relatorios.ProducoesSementes.ModelView.FiltrosProducoesSementes filtros)
        {
            // Stores the filters in the shared field before querying, as GerarRelatorio does.
            this.filtros = filtros;
            return CarregarDados();
        }

        /// <summary>
        /// Retorna os dados das etapas da produção de sementes
        /// </summary>
        /// <param name="CodProducoesSementesItens">Codigo da produção de sementes itens</param>
        /// <returns>Etapas</returns>
        private IQueryable<MV_ProducoesSementesEtapas> RetornaDadosEtapas(int CodProducoesSementesItens)
        {
            // Lists every step ordered by code, each with its net quantity for the given item.
            // Type "E" adds and type "S" subtracts; any other type counts as zero. For example,
            // entries E 100 and S 30 give 70. When the step has no rows, the sum is null and
            // becomes 0.
            var retorno = db.TAB_ProducoesSementesEtapas.OrderBy(et => et.Cod).Select(et => new MV_ProducoesSementesEtapas
            {
                Cod = et.Cod,
                Descricao = et.Descricao,
                Quantidade = db.TAB_ProducoesSementesItensEtapas.Where(psie => psie.CodProducoesSementesEtapas == et.Cod && psie.CodProducoesSementesItens == CodProducoesSementesItens).Select(psie => (psie.Tipo.Equals("E") ? psie.Quantidade : 0) - (psie.Tipo.Equals("S") ? psie.Quantidade : 0)).Sum() ?? 0
            });

            // Leaves out steps whose net quantity is zero or negative. The query stays deferred
            // until the caller materializes it.
            retorno = retorno.Where(x => x.Quantidade > 0);

            return retorno;
        }

        /// <summary>
        /// Retorna os dados do subrelatório de ProducoesSementesInsumos.
        /// </summary>
        /// <param name="codProducoesSementes">Código da ProducoesSementes a ser filtrada.</param>
        /// <returns>IQueryable com o ProducoesSementesInsumos</returns>
        public IQueryable<Relatorios.ProducoesSementes.ModelView.MV_ProducoesSementesInsumos> RetornaDadosInsumos(int codProducoesSementes = 0)
        {
            // Inner joins to productions and products, so an input whose production or product has
            // no match is left out. The product label is "code - description", and ValorTotal is
            // quantity times unit value, e.g. 5 × 12.5 = 62.5, with a null side taken as 0.
            var dados = db.TAB_ProducoesSementesInsumos.Join(db.TAB_ProducoesSementes, ins => ins.CodProducoesSementes, sem => sem.Cod, (ins, sem) => new { ins, sem })
                .Join(db.TAB_Produtos, h => h.ins.CodProdutos, prod => prod.Cod, (h, prod) => new Relatorios.ProducoesSementes.ModelView.MV_ProducoesSementesInsumos
                {
                    CodProducoesSementes = h.sem.Cod,
                    CodProducoesSementesInsumos = h.ins.Cod,
                    CodProdutos = (h.ins.CodProdutos ?? 0),
                    Produto = h.ins.CodProdutos + " - " + prod.Descricao,
                    CustoMedio = h.ins.ValorUnitario ?? 0,
                    Quantidade = (h.ins.Quantidade ?? 0),
                    ValorTotal = (h.ins.Quantidade ?? 0) * (h.ins.ValorUnitario ?? 0)
                });
            // Starts from an always-true predicate so conditions can be added with And.
            // AsExpandable lets LinqKit expand the combined predicate inside the query.
            var predicate = PredicateBuilder.True<Relatorios.ProducoesSementes.ModelView.MV_ProducoesSementesInsumos>();

            // A positive code restricts the inputs to that one production.
            if (codProducoesSementes > 0)
            {
                predicate = predicate.And(x => x.CodProducoesSementes == codProducoesSementes);
                dados = dados.AsExpandable().Where(predicate);
            }
            else if (producoesSementes.Count > 0)
            {
                // Copies the codes to a plain list so Contains can be used inside the query.
                List<int> codsProducoesSementes = producoesSementes.Select(x => x.Cod).ToList();
                predicate = predicate.And(x => codsProducoesSementes.Contains(x.CodProducoesSementes));
                dados = dados.AsExpandable().Where(predicate);
            }
            // Orders by product code, highest first.
            return dados.OrderByDescending(x => x.CodProdutos);
        }

        /// <summary>
        /// Gera o relatório de ProducoesSementes.
        /// </summary>
        public void Gerar(Relatorios.ProducoesSementes.ModelView.FiltrosProducoesSementes filtrosProducoesSementes)
        {
            // Renders the report into the page's update panel.
            GerarRelatorio(filtrosProducoesSementes).Gerar(upp);
        }

        /// <summary>
        /// Método que gera o relatório de ProducoesSementes em forma de array de bytes (para anexo em e-mail).
        /// </summary>
        /// <returns>array de bytes.</returns>
        public byte[] GerarBytes(Relatorios.ProducoesSementes.ModelView.FiltrosProducoesSementes filtrosProducoesSementes)
        {
            // Renders the same report to a byte array instead of the page.
            return GerarRelatorio(filtrosProducoesSementes).GerarBytes();
        }

        /// <summary>
        /// Chama o método do relatorio baseado no Report.
        /// </summary>
        /// <returns>ReportViewer com o relatorio de ProducoesSementes..</returns>
        private Relatorios.Impressao.ReportViewer GerarRelatorio(Relatorios.ProducoesSementes.ModelView.FiltrosProducoesSementes filtrosProducoesSementes)
        {
            // The filters must be set first, because CarregarDados, MontaFiltros and the checks
            // below read the field.
            filtros = filtrosProducoesSementes;
            producoesSementes = CarregarDados().ToList();
            // Loads the items of every production at once. The subreport handler later splits them
            // in memory per production.
            producoesSementesItens = RetornaDadosItens(0).ToList();

            // Builds listFiltro for the "Filtro" subreport.
            MontaFiltros();

            var reportViewer = new Impressao.ReportViewer();

            reportViewer.ReportDefinition = Rec_RelatorioProducoesSementes.RelatorioProducoesSementes;

            reportViewer.ReportDataSource.Add(new Impressao.ReportDataSource("MV_ProducoesSementes", producoesSementes));

            reportViewer.SubreportDefinition.Add(new Impressao.SubreportDefinition("RelatorioProducoesSementesItens", Rec_RelatorioProducoesSementes.RelatorioProducoesSementesItens));
            reportViewer.SubreportDefinition.Add(new Impressao.SubreportDefinition("RelatorioProducoesSementesEtapas", Rec_RelatorioProducoesSementes.RelatorioProducoesSementesEtapas));

            // Inputs are loaded, and their subreport registered, only when requested. The same
            // flag is also passed as a report parameter below.
            if (filtros.MostrarInsumos)
            {
                producoesSementesInsumos = RetornaDadosInsumos(0).ToList();
                reportViewer.SubreportDefinition.Add(new Impressao.SubreportDefinition("RelatorioProducoesSementesInsumos", Rec_RelatorioProducoesSementes.RelatorioProducoesSementesInsumos));
            }

            reportViewer.SubreportDefinition.Add(new Impressao.SubreportDefinition("Filtro", Filtros.Rec_Filtro.Filtro));

            // The handler answers each subreport request with data taken from the fields loaded
            // above.
            reportViewer.SubreportProcessing = new SubreportProcessingEventHandler(LocalReport_SubreportProcessing);

            reportViewer.OrientacaoImpressao = OrientacaoImpressao.Retrato;

            reportViewer.ModoImpressao = filtros.ModoImpressao;

            reportViewer.ReportParameter.Add("UtilizaControleEtapas", Evvavex.Util.ConversorHelper.Bool(filtros.UtilizaControleEtapasProducoesSementes).ToString());
            reportViewer.ReportParameter.Add("MostrarInsumos", filtros.MostrarInsumos.ToString());

            // The logo comes from company 1 unless the filter carries a positive company code.
            int codEmpLogo = 1;

            if (filtros.CodEmpresas > 0)
                codEmpLogo = filtros.CodEmpresas;

            reportViewer.CodEmpresaLogo = codEmpLogo;

            return reportViewer;
        }

        /// <summary>
        /// Chama todos os subrelatorios do relatorio de produções de sementes.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            // Matches each subreport by its path name. Only the matching block adds a data source.
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new ReportDataSource("Filtro", listFiltro));
            }

            if (e.ReportPath == "RelatorioProducoesSementesItens")
            {
                // Takes the production code from the first value of the subreport parameter.
                int codProducoesSementes = Evvavex.Util.ConversorHelper.Int(e.Parameters["CodProducoesSementes"].Values[0]);

                // Filters the preloaded items in memory, so rendering a subreport makes no new
                // query.
                e.DataSources.Add(new ReportDataSource("MV_ProducoesSementesItens", producoesSementesItens.Where(x => x.CodProducoesSementes == codProducoesSementes).ToList()));
            }

            if (e.ReportPath == "RelatorioProducoesSementesEtapas")
            {
                // Steps are queried from the database again each time this subreport is rendered
                // for an item.
                e.DataSources.Add(new ReportDataSource("MV_ProducoesSementesEtapas", RetornaDadosEtapas(Evvavex.Util.ConversorHelper.Int(e.Parameters["CodProducoesSementesItens"].Values[0])).ToList()));
            }

            if (e.ReportPath == "RelatorioProducoesSementesInsumos")
            {
                int codProducoesSementes = Evvavex.Util.ConversorHelper.Int(e.Parameters["CodProducoesSementes"].Values[0]);

                // Uses the inputs list that GerarRelatorio loads only when MostrarInsumos is set.
                e.DataSources.Add(new ReportDataSource("MV_ProducoesSementesInsumos", producoesSementesInsumos.Where(x => x.CodProducoesSementes == codProducoesSementes).ToList()));
            }
        }

        /// <summary>
        /// Monta os filtros
        /// </summary>
        private void MontaFiltros()
        {
            // Rebuilt on every call. The company line is always added; each other line is added
            // only when its code is positive or its text is non-empty.
            listFiltro = new List<Filtro>();

            listFiltro.Add(new Filtro("Empresa:", filtros.Empresas));

            if (filtros.CodProdutor > 0)
                listFiltro.Add(new Filtro("Produtor:", filtros.Produtor));

            if (filtros.CodProdutosOrigem > 0)
                listFiltro.Add(new Filtro("Produto Origem:", filtros.ProdutosOrigem));

            if (filtros.CodProdutosLote > 0)
                listFiltro.Add(new Filtro("Produto Lote:", filtros.ProdutosLote));

            if (filtros.CodProducoesSementesEtapas > 0)
                listFiltro.Add(new Filtro("Etapa:", filtros.ProducoesSementesEtapas));

            if (filtros.CodProducoesSementesStatus > 0)
                listFiltro.Add(new Filtro("Status:", filtros.ProducoesSementesStatus));

            if (!string.IsNullOrEmpty(filtros.Safra))
                listFiltro.Add(new Filtro("Safra:", filtros.Safra));

            if (!string.IsNullOrEmpty(filtros.Lote))
                listFiltro.Add(new Filtro("Lote:", filtros.Lote));

            // Any value other than "G" adds a situation line, shown as "Normal" for "N" and
            // "Cancelada" for everything else.
            if (!filtros.Situacao.Equals("G"))
                listFiltro.Add(new Filtro("Situação:", filtros.Situacao.Equals("N") ? "Normal" : "Cancelada"));
        }
    }
}
