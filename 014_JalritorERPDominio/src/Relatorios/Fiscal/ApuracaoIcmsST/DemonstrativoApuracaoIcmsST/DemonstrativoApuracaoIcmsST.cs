/*
 * Builds the ICMS ST apportionment statement for one company and one year-month. It can render the
 * statement into the UpdatePanel given at construction or return it as bytes. Both entry points go
 * through GerarRelatorio, which stores the filters, validates them, loads the movement rows, sums
 * them per product for the main report and registers two subreports. The filter header rows and
 * the movement rows stay in instance lists, because LocalReport_SubreportProcessing reads them
 * later, when the viewer asks for each subreport's data.
 */
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoApuracaoIcmsST.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoApuracaoIcmsST
{
    public partial class DemonstrativoApuracaoIcmsST
    {
        private UpdatePanel upp;
        private FiltrosDemonstrativoApuracaoIcmsST filtros;
        private List<MV_DemonstrativoApuracaoIcmsSTProduto> listDemonstrativoProdutos;
        private List<MV_DemonstrativoApuracaoIcmsSTProdutoMovimento> listDemonstrativoProdutosMovimento;
        private List<Filtro> listFiltro;
        private DataBaseEntities db = null;

        public DemonstrativoApuracaoIcmsST(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;
            listFiltro = new List<Filtro>();
        }

        /// <summary>
        /// Renders into the UpdatePanel passed to the constructor; a validation failure throws
        /// RegraDeNegocioException before anything is rendered.
        /// </summary>
        public void Gerar(FiltrosDemonstrativoApuracaoIcmsST filtros)
        {
            GerarRelatorio(filtros)
                .Gerar(upp);
        }

        /// <summary>
        /// Uses the same pipeline as Gerar, but returns the rendered report as a byte array instead
        /// of writing to the panel.
        /// </summary>
        public byte[] GerarBytes(FiltrosDemonstrativoApuracaoIcmsST filtros)
        {
            return GerarRelatorio(filtros)
                .GerarBytes();
        }

        private ReportViewer GerarRelatorio(FiltrosDemonstrativoApuracaoIcmsST filtros)
        {
            this.filtros = filtros;

            // The checks run in this order: company, then a zero period, then the period length.
            // Only the company error carries the name of the offending property.
            if (filtros.CodEmpresas == 0)
                throw new RegraDeNegocioException("Empresa não informada.",
                    new AttributeValidation(
                        ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosDemonstrativoApuracaoIcmsST>(
                            x => x.CodEmpresas)));

            if (filtros.AnoMes == 0)
                throw new RegraDeNegocioException("Período não informado.");

            // The month and year are later cut out of AnoMes by position, so only a six-digit
            // yyyyMM number splits cleanly.
            if (filtros.AnoMes.ToString().Length != 6)
                throw new RegraDeNegocioException("Período inválido.");

            CarregarDados();

            // No report is built when no movement rows were loaded.
            if (listDemonstrativoProdutosMovimento.Count == 0)
                throw new RegraDeNegocioException("Não encontrado documentos para apuração.");

            ReportViewer reportRenderHelper = new ReportViewer();
            reportRenderHelper.ReportDefinition = Rec_DemonstrativoApuracaoIcmsST.RL_DemonstrativoApuracaoIcmsST;
            reportRenderHelper.SubreportDefinition.Add(new SubreportDefinition("Filtro",
                Rec_Filtro.Filtro));

            reportRenderHelper.SubreportDefinition.Add(new SubreportDefinition(
                "DemonstrativoApuracaoIcmsSTProdutoMovimento",
                Rec_DemonstrativoApuracaoIcmsST.RL_DemonstrativoApuracaoIcmsSTMovimento));

            reportRenderHelper.ReportDataSource.Add(new ReportDataSource(
                "MV_DemonstrativoApuracaoIcmsSTProduto",
                listDemonstrativoProdutos));

            // This handler supplies the subreport data from listFiltro and the movement list, so
            // both must still hold what was loaded above.
            reportRenderHelper.SubreportProcessing = LocalReport_SubreportProcessing;
            reportRenderHelper.CodEmpresaLogo = ConversorHelper.Int(filtros.CodEmpresas);
            reportRenderHelper.ReportParameter.Add("TipoRelatorio",
                EnumHelper.RetornaIdDoEnumeradoInt(filtros.TipoRelatorio, typeof(TipoRelatorio)).ToString());
            reportRenderHelper.ModoImpressao = filtros.ModoImpressao;

            return reportRenderHelper;
        }

        private void CarregarDados()
        {
            listFiltro.Add(new Filtro("Empresa:", filtros.Empresa));
            // For example, AnoMes 202403 gives month 3 from Substring(4) and year 2024 from
            // Substring(0, 4), shown as the month name followed by the year.
            listFiltro.Add(new Filtro("Período:",
                string.Format("{0} - {1}",
                    DateHelper.ObterNomeMes(
                        ConversorHelper.Int(filtros.AnoMes.ToString().Substring(4)), false),
                    filtros.AnoMes.ToString().Substring(0, 4))));

            // This call must come before the grouping, which reads
            // listDemonstrativoProdutosMovimento.
            CarregarDadosMovimento();

            // Rows with the same product code and name become one summary row. For example, two
            // movements of product 10 with credits 5 and 7 give a credit of 12. A code that
            // appears with two different names yields two rows.
            var listaagrupadaProdutos = listDemonstrativoProdutosMovimento
                .GroupBy(lst => new { lst.CodProdutos, lst.Produtos })
                .Select(g => new MV_DemonstrativoApuracaoIcmsSTProduto
                {
                    CodProdutos = g.Key.CodProdutos,
                    Produtos = g.Key.Produtos,
                    ValorCredito = g.Sum(x => x.ValorCredito),
                    ValorDebito = g.Sum(x => x.ValorDebito),
                    ValorDiferenca = g.Sum(x => x.ValorDiferenca)
                });

            listDemonstrativoProdutos = listaagrupadaProdutos.ToList();
        }

        private void LocalReport_SubreportProcessing(object sender, Microsoft.Reporting.WebForms.SubreportProcessingEventArgs e)
        {
            // The paths must match the subreport names registered in GerarRelatorio; any other
            // path gets no data source.
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", listFiltro));
            }
            else if (e.ReportPath ==
                     "DemonstrativoApuracaoIcmsSTProdutoMovimento")
            {
                // The first value of the subreport's first parameter is read as the product code,
                // so each product's section lists only that product's movement rows.
                List<MV_DemonstrativoApuracaoIcmsSTProdutoMovimento> lista =
                    CarregaDadosMovimentoProduto(ConversorHelper.Int(e.Parameters[0].Values[0]));
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_DemonstrativoApuracaoIcmsSTProdutoMovimento"
                    , lista));
            }
        }

        private List<MV_DemonstrativoApuracaoIcmsSTProdutoMovimento> CarregaDadosMovimentoProduto(
            int codProdutos)
        {
            var listaProduto =
                listDemonstrativoProdutosMovimento
                    .Where(mov => mov.CodProdutos == codProdutos).ToList();

            return listaProduto;
        }
    }
}
