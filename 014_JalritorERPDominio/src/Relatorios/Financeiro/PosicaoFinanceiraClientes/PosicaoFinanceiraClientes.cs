/*
 * Builds and renders the client financial position report into an UpdatePanel. Gerar first stores
 * the user's filters, then loads the filter summary and the title rows, and stops with a warning
 * when there are no rows. Only then does it load the advances and cheque lists. It then configures
 * a ReportViewer with parameters, three subreports and a handler. At render time, that handler
 * feeds the subreports from the lists held in this object's fields.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Financeiro.PosicaoFinanceiraClientes.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using LinqKit;

namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.PosicaoFinanceiraClientes
{
    public partial class PosicaoFinanceiraClientes
    {
        /// <summary>
        /// The panel that the finished viewer is rendered into through Gerar.
        /// </summary>
        private UpdatePanel upp;
        /// <summary>
        /// When no context is passed, the constructor creates its own context.
        /// </summary>
        private DataBaseEntities db = null;
        private List<MV_PosicaoFinanceiraClientes> posicaoFinanceiraClientes;
        private List<MV_PosicaoFinanceiraAdiantamentos> posicaoFinanceiraAdiantamentos;
        private List<MV_ResumoCheques> resumoCheques;
        private FiltrosPosicaoFinanceiraClientes filtrosPosicaoFinanceiraClientes;
        private List<Filtro> filtros;
        /// <summary>
        /// Goes to the report as text formatted with "{0:N}" in the current culture's number
        /// format.
        /// </summary>
        private decimal totalSaldoTitulos;

        public PosicaoFinanceiraClientes(UpdatePanel upp, DataBaseEntities db = null)
        {
            // If the caller passes a context, it is reused so the report's queries run against
            // that caller's context.
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;
        }

        public void Gerar(FiltrosPosicaoFinanceiraClientes filtros)
        {
            GerarRelatorio(filtros)
                .Gerar(upp);
        }

        /// <summary>
        /// The filters must be stored before CarregaDadosRelatorio runs, because the predicate and
        /// the filter summary both read that field. If no rows are found, the exception is thrown
        /// before any viewer exists.
        /// </summary>
        private ReportViewer GerarRelatorio(FiltrosPosicaoFinanceiraClientes filtros)
        {
            this.filtrosPosicaoFinanceiraClientes = filtros;
            CarregaDadosRelatorio();

            ReportViewer reportViewer = new ReportViewer();
            reportViewer.ReportDefinition = Rec_PosicaoFinanceiraClientes.PosicaoFinanceiraClientes;
            reportViewer.ReportParameter.Add("MostrarResumoCheques", filtros.MostrarResumoCheques.ToString());
            reportViewer.ReportParameter.Add("AnaliseAdiantamentos", filtros.AnaliseAdiantamentos.ToString());
            // Only the value 2 becomes "True"; for example, 0 or 1 become "False".
            reportViewer.ReportParameter.Add("AgruparEntradaSaida", filtros.AgruparEntradaSaida == 2 ? "True" : "False");
            reportViewer.ReportParameter.Add("TotalSaldoTitulos", string.Format("{0:N}", totalSaldoTitulos));
            // These names must match the ReportPath checks in LocalReport_SubreportProcesssing, or
            // the subreport gets no data.
            reportViewer.SubreportDefinition.Add(new SubreportDefinition("PosicaoFinanceiraAdiantamentos", Rec_PosicaoFinanceiraClientes.PosicaoFinanceiraAdiantamentos));
            reportViewer.SubreportDefinition.Add(new SubreportDefinition("ResumoCheques", Rec_PosicaoFinanceiraClientes.ResumoCheques));
            reportViewer.SubreportDefinition.Add(new SubreportDefinition("Filtro", Rec_Filtro.Filtro));
            // The handler reads the fields when each subreport is processed, so the lists must
            // already be loaded.
            reportViewer.SubreportProcessing = new Microsoft.Reporting.WebForms.SubreportProcessingEventHandler(LocalReport_SubreportProcesssing);
            reportViewer.ReportDataSource.Add(new ReportDataSource("MV_PosicaoFinanceiraClientes", posicaoFinanceiraClientes));
            reportViewer.ModoImpressao = filtros.ModoImpressao;
            reportViewer.Width = 46.5m;
            reportViewer.OrientacaoImpressao = Util.OrientacaoImpressao.Paisagem;

            // The ?.Count > 0 test is false for a null or empty list. In that case the session
            // company is used, or 1 when it converts to zero or less; for example, a CodEmpresa of
            // 0 gives logo 1.
            if (filtros.CodEmpresas?.Count > 0) {
                reportViewer.CodEmpresaLogo = filtros.CodEmpresas[0];
            } else {
                reportViewer.CodEmpresaLogo = (ConversorHelper.Int(db.SessionUser.CodEmpresa) > 0 ? ConversorHelper.Int(db.SessionUser.CodEmpresa) : 1);
            }

            return reportViewer;
        }

        /// <summary>
        /// Any other ReportPath adds no data source.
        /// </summary>
        private void LocalReport_SubreportProcesssing(object sender, Microsoft.Reporting.WebForms.SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", this.filtros));
            else if (e.ReportPath == "ResumoCheques")
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_ResumoCheques", this.resumoCheques));
            else if (e.ReportPath == "PosicaoFinanceiraAdiantamentos")
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_PosicaoFinanceiraAdiantamentos", this.posicaoFinanceiraAdiantamentos));
        }

        /// <summary>
        /// Both helpers append to the list created in CarregaFiltros, so they must only be called
        /// after it.
        /// </summary>
        private void AdicionarFiltroData(string filtroDescricao, DateTime? dataInicial, DateTime? dataFinal)
        {
            filtros.Add(new Filtro(filtroDescricao, dataInicial, dataFinal));
        }
        private void AdicionarFiltro(string filtroDescricao, string filtroValor)
        {
            filtros.Add(new Filtro(filtroDescricao, filtroValor));
        }

        /// <summary>
        /// The advances and cheques are loaded only after the main list proves non-empty. An empty
        /// result surfaces as a warning-level business exception.
        /// </summary>
        private void CarregaDadosRelatorio()
        {
            CarregaFiltros();
            CarregaPosicaoFinanceiraClientes();

            if (posicaoFinanceiraClientes.Count == 0)
            {
                throw new RegraDeNegocioException("Nenhum registro encontrado.").asWarning();
            }

            CarregaPosicaoFinanceiraAdiantamentos();
            CarregaResumoCheques();
        }

        /// <summary>
        /// Starts from an always-true LinqKit predicate and ANDs on each condition, so every
        /// omitted filter leaves the rows unrestricted by it.
        /// </summary>
        private System.Linq.Expressions.Expression<Func<MV_PosicaoFinanceiraClientes, bool>> MontaFiltros()
        {
            var predicate = PredicateBuilder.True<MV_PosicaoFinanceiraClientes>();

            Permissao permissao = new Permissao(db);

            {
                // Natures blocked for the user are excluded only when the permission query returns
                // one.
                var naturezas = permissao.QueryNaturezaOperacaoBloqueadas(false, 0);
                if (naturezas != null)
                    predicate = predicate.And(x => naturezas.Contains(x.CodNaturezaOperacao) == false);
            }

            {
                // This restriction is always applied, so even with no company filter the rows are
                // limited to the permitted companies; the user's own selection narrows them
                // further.
                var empresas = permissao.QueryEmpresas();
                predicate = predicate.And(x => empresas.Contains(x.CodEmpresas));
            }

            if (filtrosPosicaoFinanceiraClientes.CodEmpresas?.Count > 0)
                predicate = predicate.And(x => filtrosPosicaoFinanceiraClientes.CodEmpresas.Contains(x.CodEmpresas));

            if (filtrosPosicaoFinanceiraClientes.CodClientes?.Count > 0)
                predicate = predicate.And(x => filtrosPosicaoFinanceiraClientes.CodClientes.Contains(x.CodClientes));

            // DateTime.MinValue means the bound is unset, and both bounds are inclusive.
            if (filtrosPosicaoFinanceiraClientes.DataInicial != DateTime.MinValue)
                predicate = predicate.And(x => x.DataEmissao >= filtrosPosicaoFinanceiraClientes.DataInicial);

            if (filtrosPosicaoFinanceiraClientes.DataFinal != DateTime.MinValue)
                predicate = predicate.And(x => x.DataEmissao <= filtrosPosicaoFinanceiraClientes.DataFinal);

            // Tipo 2 keeps both directions. Tipo 0 keeps TipoNatureza false, and any other value
            // keeps true; for example, Tipo 1 keeps Saida only.
            if (filtrosPosicaoFinanceiraClientes.Tipo != 2)
                predicate = predicate.And(x => x.TipoNatureza == (filtrosPosicaoFinanceiraClientes.Tipo == 0 ? false : true)); //false - Entrada, true - Saida

            if ( filtrosPosicaoFinanceiraClientes.CodNaturezaOperacao?.Count > 0)
                predicate = predicate.And(x => filtrosPosicaoFinanceiraClientes.CodNaturezaOperacao.Contains(x.CodNaturezaOperacao));

            // Builds one query per selected cost centre and concatenates them, so a note matches
            // when it is linked to any selected centre.
            if (filtrosPosicaoFinanceiraClientes.CentrosCusto?.Count > 0)
            {
                var queryNotasCC = db.TAB_NotasCentrosCusto.Select(cc => cc);

                // The counter makes the first per-centre query replace this empty seed, so the
                // combined query stays rooted in the database set.
                IQueryable<TAB_NotasCentrosCusto> q = Enumerable.Empty<TAB_NotasCentrosCusto>().AsQueryable();
                int cont = 0;

                foreach (var centroCusto in filtrosPosicaoFinanceiraClientes.CentrosCusto)
                {
                    // The foreach variable is fresh on each iteration in C# 5 and later, so each
                    // query keeps its own centre.
                    var r = queryNotasCC.Where(x => x.CodCentrosCusto == centroCusto.CodCentrosCusto);
                    // A sub-centre code of zero or less means the whole centre.
                    if (centroCusto.CodSubCentrosCusto > 0)
                        r = r.Where(x => x.CodSubCentrosCusto == centroCusto.CodSubCentrosCusto);

                    if (cont > 0)
                        q = q.Concat(r);
                    else
                        q = r;

                    cont++;
                }

                queryNotasCC = q;

                // A row is kept when at least one link in the combined query has the row's
                // CodNotas; duplicates from overlapping centres do not matter to Any.
                predicate = predicate.And(x => queryNotasCC.Any(cc => cc.CodNotas == x.CodNotas));
            }

            return predicate;
        }

        private void CarregaFiltros()
        {
            // A new list is created on each run, so repeated runs do not pile up old filter lines.
            filtros = new List<Filtro>();
            
            if (filtrosPosicaoFinanceiraClientes.CodEmpresas?.Count > 0)
                AdicionarFiltro("Empresa(s):", String.Join(",", filtrosPosicaoFinanceiraClientes.Empresas));

            // The date line appears when either bound is set; each bound goes through
            // ConversorHelper.DateNull on its string form.
            if (filtrosPosicaoFinanceiraClientes.DataInicial != DateTime.MinValue || filtrosPosicaoFinanceiraClientes.DataFinal != DateTime.MinValue)
                AdicionarFiltroData("Data:", ConversorHelper.DateNull(filtrosPosicaoFinanceiraClientes.DataInicial.ToString()), ConversorHelper.DateNull(filtrosPosicaoFinanceiraClientes.DataFinal.ToString()));

            if (filtrosPosicaoFinanceiraClientes.CodClientes?.Count > 0)
                AdicionarFiltro("Cliente(s):", String.Join(",", filtrosPosicaoFinanceiraClientes.Clientes));

            // Tipo 2 adds no line, because the report then covers both directions.
            if (filtrosPosicaoFinanceiraClientes.Tipo.Equals(0) || filtrosPosicaoFinanceiraClientes.Tipo.Equals(1))
                AdicionarFiltro("Tipo:", (filtrosPosicaoFinanceiraClientes.Tipo.Equals(0) ? "Entrada" : "Saida"));
            
            if (filtrosPosicaoFinanceiraClientes.CentrosCusto?.Count > 0)
                AdicionarFiltro("Centro de Custo:", filtrosPosicaoFinanceiraClientes.DescricaoCentrosCusto);
        }
    }
}
