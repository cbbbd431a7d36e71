/*
 * Builds the sales-contract profitability report. GerarRelatorio stores the filters, loads the
 * sales contracts and the CPR purchase contracts tied to them, totals each sale's purchases, and
 * sets up a ReportViewer with the main ContratosVenda definition plus the Filtro and
 * ContratosComprasCPR subreports. Gerar renders into the UpdatePanel, while GerarBytes returns the
 * output as bytes. The fields filtros, listFiltros and both lists are shared state. Each
 * generation overwrites them, and the subreport handler reads them later, so they must be loaded
 * before the viewer processes subreports.
 */
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Graos.ContratosVendaRentabilidade.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ContratosVendaRentabilidade
{
    public partial class ContratosVendaRentabilidade
    {
        private UpdatePanel upp;
        private FiltrosContratosVendaRentabilidade filtros;
        private List<Filtro> listFiltros;
        /// <summary>
        /// The database context is either passed in by the caller or created by the constructor. It
        /// also supplies the session user for the logo and the permission query.
        /// </summary>
        private DataBaseEntities db = null;

        /// <summary>
        /// Filled by CarregaContratosVenda, then changed in place by
        /// AjustaContratosVendaComReferenciasComprasCPR, which writes the purchase totals onto each
        /// row.
        /// </summary>
        private List<MV_ContratosVenda> listaContratosVenda = null;
        /// <summary>
        /// Kept for as long as the report lives, because the ContratosComprasCPR subreport filters
        /// it again for each contract.
        /// </summary>
        private List<MV_ContratosCompraCPR> listaContratosCompraCPR = null;

        public ContratosVendaRentabilidade(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
            this.upp = upp;
        }

        public void Gerar(FiltrosContratosVendaRentabilidade filtros)
        {
            GerarRelatorio(filtros).Gerar(upp);
        }

        public byte[] GerarBytes(FiltrosContratosVendaRentabilidade filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        private ReportViewer GerarRelatorio(FiltrosContratosVendaRentabilidade filtros)
        {
            // Stored in the field before loading, because CarregaDadosRelatorio and the helpers it
            // calls read this.filtros rather than a parameter.
            this.filtros = filtros;
            CarregaDadosRelatorio();

            var relatorio = new ReportViewer();
            relatorio.ReportDefinition = Rec_ContratosVendaRentabilidade.ContratosVenda;

            relatorio.ReportDataSource.Add(new ReportDataSource("MV_ContratosVenda", listaContratosVenda));
            relatorio.SubreportDefinition.Add(new SubreportDefinition("Filtro", Jalritor.ERP.Dominio.Relatorios.Filtros.Rec_Filtro.Filtro));
            relatorio.SubreportDefinition.Add(new SubreportDefinition("ContratosComprasCPR", Rec_ContratosVendaRentabilidade.ContratosComprasCPR));

            // Subreports get their data later, through this handler, rather than from
            // ReportDataSource entries added here.
            relatorio.SubreportProcessing = LocalReport_SubreportProcessing;

            relatorio.ModoImpressao = filtros.ModoImpressao;
            // The logo uses the session user's company. Any value not above zero falls back to
            // company 1.
            relatorio.CodEmpresaLogo = db.SessionUser.CodEmpresa.Int() > 0 ? db.SessionUser.CodEmpresa.Int() : 1;
            relatorio.OrientacaoImpressao = OrientacaoImpressao.Paisagem;

            return relatorio;
        }

        private void CarregaDadosRelatorio()
        {
            // A product is required. Zero raises a business-rule error that points the UI at the
            // CodProdutos field, before any data is loaded.
            if (filtros.CodProdutos == 0)
                throw new RegraDeNegocioException("Produto nao informado", new AttributeValidation("CodProdutos", TypeNotificator.UiFeedbackTradicional));

            CarregaFiltros();
            CarregaContratosVenda();
            CarregaContratosCompraCPR();
            // Must run last, after both lists are loaded, because it matches them on
            // CodContratosGraos.
            AjustaContratosVendaComReferenciasComprasCPR();
        }

        private void CarregaContratosVenda()
        {
            listaContratosVenda = QueryContratosVenda().ToList();
        }
        private void CarregaContratosCompraCPR()
        {
            listaContratosCompraCPR = QueryContratosCompraCPR().ToList();
        }

        private void AjustaContratosVendaComReferenciasComprasCPR()
        {
            foreach (var venda in listaContratosVenda)
            {
                // Sums every CPR purchase with the same CodContratosGraos. A sale with no
                // purchases gets 0 for both totals, and its PrecoCompra is left untouched.
                venda.QuantidadeCompra = listaContratosCompraCPR.Where(x => x.CodContratosGraos == venda.CodContratosGraos).Sum(x => x.Quantidade);
                venda.ValorCompra = listaContratosCompraCPR.Where(x => x.CodContratosGraos == venda.CodContratosGraos).Sum(x => x.Valor);

                if (venda.QuantidadeCompra > 0)
                {
                    // Weight is converted to sacks before pricing. QuantidadeCompra 6000 with
                    // PesoSaco 60 gives 100 sacks, and a ValorCompra of 12000 then gives a
                    // PrecoCompra of 120.00. The check above keeps quantidadeSacas from being
                    // zero.
                    decimal quantidadeSacas = venda.QuantidadeCompra / venda.PesoSaco;
                    venda.PrecoCompra = (venda.ValorCompra / quantidadeSacas).Round(2);
                }
            }
        }

        /// <summary>
        /// Builds a LinqKit predicate over MV_ContratosVenda. It starts from always-true and ANDs
        /// on one clause for each filter that is filled.
        /// </summary>
        private System.Linq.Expressions.Expression<Func<MV_ContratosVenda, bool>> MontaFiltros()
        {
            var p = LinqKit.PredicateBuilder.True<MV_ContratosVenda>();
            Permissao permissao = new Permissao(db);

            // Explicit companies limit the rows to those companies. A null or empty list limits
            // them to the companies returned by the Permissao query.
            if (filtros.CodEmpresas != null && filtros.CodEmpresas.Count > 0)
                p = p.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));
            else if (filtros.CodEmpresas == null || (filtros.CodEmpresas != null && filtros.CodEmpresas.Count == 0))
            {
                var empresas = permissao.QueryEmpresas();
                p = p.And(x => empresas.Contains(x.CodEmpresas));
            }

            if (filtros.CodClientes > 0)
                p = p.And(x => x.CodClientes == filtros.CodClientes);

            if (filtros.CodProdutos > 0)
                p = p.And(x => x.CodProdutos == filtros.CodProdutos);

            if (filtros.CodContratosGraos > 0)
                p = p.And(x => x.CodContratosGraos == filtros.CodContratosGraos);

            if (!string.IsNullOrWhiteSpace(filtros.Numero))
                p = p.And(x => x.NumeroContrato.Equals(filtros.Numero));

            // Safra is an int in the filters but a string in the view, so it is compared as text.
            if (filtros.Safra > 0)
                p = p.And(x => x.Safra.Equals(filtros.Safra.ToString()));

            // Dates filter only for DataEmissao (issue date) or DataVencimento (due date), and both
            // bounds are inclusive. Any other TipoData ignores the dates.
            if (filtros.TipoData == TipoData.DataEmissao)
            {
                if (filtros.DataInicial != null)
                    p = p.And(x => x.DataEmissao >= filtros.DataInicial);

                if (filtros.DataFinal != null)
                    p = p.And(x => x.DataEmissao <= filtros.DataFinal);
            }

            if (filtros.TipoData == TipoData.DataVencimento)
            {
                if (filtros.DataInicial != null)
                    p = p.And(x => x.DataVencimento >= filtros.DataInicial);

                if (filtros.DataFinal != null)
                    p = p.And(x => x.DataVencimento <= filtros.DataFinal);
            }

            // Every row must have ReferenciarContratosCompraCPR set to true, whatever other
            // filters are set.
            p = p.And(x => x.ReferenciarContratosCompraCPR == true);

            return p;
        }

        /// <summary>
        /// Collects the label/value pairs shown by the Filtro subreport. Each entry mirrors a
        /// filter that was filled.
        /// </summary>
        private void CarregaFiltros()
        {
            listFiltros = new List<Filtro>();

            // The check uses CodEmpresas but prints the names from Empresas, so both lists are
            // expected to be filled together.
            if (filtros.CodEmpresas != null && filtros.CodEmpresas.Count > 0)
                AdicionaFiltro("Empresa(s):", string.Join(",", filtros.Empresas));

            if (filtros.CodClientes > 0)
                AdicionaFiltro("Cliente:", string.Format("{0}-{1}", filtros.CodClientes, filtros.Cliente));

            if (filtros.CodProdutos > 0)
                AdicionaFiltro("Produto:", string.Format("{0}-{1}", filtros.CodProdutos, filtros.Produto));

            if (filtros.CodContratosGraos > 0)
                AdicionaFiltro("Cod.Contrato:", filtros.CodContratosGraos.ToString());

            if (!string.IsNullOrWhiteSpace(filtros.Numero))
                AdicionaFiltro("Número CTR:", filtros.Numero.ToString());

            if (filtros.Safra > 0)
                AdicionaFiltro("Safra:", filtros.Safra.ToString());
            
            if(filtros.CodContratosGraosCPRFormas > 0)
                AdicionaFiltro("Forma:", string.Format("{0}", filtros.Forma));

            // The period is listed whenever a date is set, even when TipoData makes MontaFiltros
            // ignore the dates. The date-type line below appears only for DataEmissao or
            // DataVencimento.
            if (filtros.DataInicial != null || filtros.DataFinal != null)
                AdicionaFiltro("Período:", string.Format("{0} a {1}", filtros.DataInicial.Data(), filtros.DataFinal.Data()));

            if ((filtros.TipoData == TipoData.DataEmissao || filtros.TipoData == TipoData.DataVencimento) &&
                (filtros.DataInicial != null || filtros.DataFinal != null))
            {
                AdicionaFiltro("Tipo de Data:", filtros.TipoData.ToString());
            }
        }

        private void AdicionaFiltro(string filtroDescricao, string filtroValor)
        {
            listFiltros.Add(new Filtro(filtroDescricao, filtroValor));
        }

        /// <summary>
        /// Runs for each subreport instance the viewer processes and tells them apart by
        /// ReportPath.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, Microsoft.Reporting.WebForms.SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", listFiltros));
            }

            if (e.ReportPath == "ContratosComprasCPR")
            {
                // Each ContratosComprasCPR instance gets its contract code as the first value of
                // the CodContratosGraos parameter and is given only the purchases of that
                // contract.
                var codContratosGraos = e.Parameters["CodContratosGraos"].Values[0].Int();
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_ContratosCompraCPR", listaContratosCompraCPR.Where(x => x.CodContratosGraos == codContratosGraos).ToList()));
            }
        }


    }
}
