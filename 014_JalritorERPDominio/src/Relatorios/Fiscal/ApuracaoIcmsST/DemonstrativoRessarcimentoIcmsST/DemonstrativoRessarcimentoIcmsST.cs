/*
 * Builds the ICMS-ST reimbursement statement for one company and period, either rendering it into
 * an UpdatePanel or returning it as bytes. Both public entry points go through GerarRelatorio,
 * which validates the filters and stores them in a field that the loading and query methods read.
 * It then loads and aggregates the rows and configures a ReportViewer. For sales, each
 * reimbursement link gets a computed amount from the purchase item's prorated bases and rates, and
 * links are then merged per note item with their amounts summed. The filter subreport gets its
 * rows from listFiltro through the SubreportProcessing callback.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST
{
    public partial class DemonstrativoRessarcimentoIcmsST
    {
        /// <summary>
        /// Holds the caller's context when one is passed, otherwise one created in the constructor,
        /// and every query here runs against it.
        /// </summary>
        private DataBaseEntities db = null;
        private UpdatePanel upp;
        /// <summary>
        /// Assigned at the start of GerarRelatorio, so CarregarDados and the query methods must
        /// only run after that assignment.
        /// </summary>
        private FiltrosDemonstrativoRessarcimentoIcmsST filtros;
        /// <summary>
        /// One row per note item, built by CarregarDados and bound as the report's main data
        /// source.
        /// </summary>
        private List<MV_DemonstrativoRessarcimentoIcmsST> listDemonstrativoIcmsST;
        /// <summary>
        /// Label and value pairs for the Filtro subreport, handed over in
        /// LocalReport_SubreportProcessing.
        /// </summary>
        private List<Filtro> listFiltro;

        public DemonstrativoRessarcimentoIcmsST(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;
            listFiltro = new List<Filtro>();
        }

        /// <summary>
        /// Renders into the panel given to the constructor.
        /// </summary>
        public void Gerar(FiltrosDemonstrativoRessarcimentoIcmsST filtros)
        {
            ReportViewer reportViewer = GerarRelatorio(filtros);
            reportViewer.Gerar(upp);
        }

        public byte[] GerarBytes(FiltrosDemonstrativoRessarcimentoIcmsST filtros)
        {
            ReportViewer reportViewer = GerarRelatorio(filtros);
            return reportViewer.GerarBytes();
        }

        private ReportViewer GerarRelatorio(FiltrosDemonstrativoRessarcimentoIcmsST filtros)
        {
            this.filtros = filtros;

            // Each missing filter raises a business-rule exception that names the offending
            // property, so the message can be tied to that field.
            if (filtros.CodEmpresas == 0)
                throw new RegraDeNegocioException("Empresa não informada.", new Util.UI.Mensagens.AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosDemonstrativoRessarcimentoIcmsST>(x => x.CodEmpresas), null));

            if (!filtros.DataInicial.HasValue)
                throw new RegraDeNegocioException("Data inicial não informada.", new Util.UI.Mensagens.AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosDemonstrativoRessarcimentoIcmsST>(x => x.DataInicial), null));

            if (!filtros.DataFinal.HasValue)
                throw new RegraDeNegocioException("Data final não informada.", new Util.UI.Mensagens.AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosDemonstrativoRessarcimentoIcmsST>(x => x.DataFinal), null));

            // Runs only after validation, because it formats both dates and the queries depend on
            // the filters.
            CarregarDados();

            // An empty result raises an exception instead of producing an empty report.
            if (listDemonstrativoIcmsST.Count == 0)
                throw new RegraDeNegocioException("Não encontrado documentos para apuração.");

            ReportViewer reportViewer = new ReportViewer();
            reportViewer.ReportDefinition = Rec_DemonstrativoRessarcimentoIcmsST.RL_DemonstrativoRessarcimentoIcmsST;
            reportViewer.SubreportDefinition.Add(new SubreportDefinition("Filtro", Rec_Filtro.Filtro));
            // The data source name must match the dataset name in the report definition.
            reportViewer.ReportDataSource.Add(new ReportDataSource(nameof(MV_DemonstrativoRessarcimentoIcmsST), listDemonstrativoIcmsST));
            reportViewer.SubreportProcessing = LocalReport_SubreportProcessing;
            reportViewer.CodEmpresaLogo = ConversorHelper.Int(filtros.CodEmpresas);
            // The movement type reaches the report as the enum's id in text form.
            reportViewer.ReportParameter.Add(nameof(filtros.TipoMovimento), EnumHelper.RetornaIdDoEnumerado(filtros.TipoMovimento).ToString());
            reportViewer.ModoImpressao = filtros.ModoImpressao;

            return reportViewer;
        }

        private void CarregarDados()
        {
            listFiltro.Add(new Filtro("Empresa:", filtros.Empresa));
            // Nullable dates use their default ToString, so the period shows the current culture's
            // full date-time format.
            listFiltro.Add(new Filtro("Período:", string.Format("{0} - {1}", filtros.DataInicial.ToString(), filtros.DataFinal.ToString())));

            var listDemonstrativoIcmsStMovimento = CarregarDadosMovimento();

            // Sale links sharing one note item are merged: descriptive fields come from the first
            // row, while reimbursement amounts add up, e.g. links of 4.00 and 2.50 give 6.50; a
            // null sum becomes 0.
            listDemonstrativoIcmsST = listDemonstrativoIcmsStMovimento.GroupBy(mov => new { mov.CodNotasItens }).Select(g => new MV_DemonstrativoRessarcimentoIcmsST
            {
                NFeID = g.Select(x => x.NFeID).FirstOrDefault(),
                NumeroNota = g.Select(x => x.NumeroNota).FirstOrDefault(),
                DataEmissao = g.Select(x => x.DataEmissao).FirstOrDefault(),
                DescricaoCliente = g.Select(x => x.DescricaoCliente).FirstOrDefault(),
                CNPJCPF = g.Select(x => x.CNPJCPF).FirstOrDefault(),
                Estado = g.Select(x => x.Estado).FirstOrDefault(),
                Item = g.Select(x => x.Item).FirstOrDefault(),
                CodigoBarra = g.Select(x => x.CodigoBarra).FirstOrDefault(),
                CodProdutos = g.Select(x => x.CodProdutos).FirstOrDefault(),
                DescricaoProdutos = g.Select(x => x.DescricaoProdutos).FirstOrDefault(),
                CFOP = g.Select(x => x.CFOP).FirstOrDefault(),
                Quantidade = g.Select(x => x.Quantidade).FirstOrDefault(),
                UN = g.Select(x => x.UN).FirstOrDefault(),
                ValorTotal = g.Select(x => x.ValorTotal).FirstOrDefault(),
                BaseCalculoICMS = g.Select(x => x.BaseCalculoICMS).FirstOrDefault(),
                ValorICMS = g.Select(x => x.ValorICMS).FirstOrDefault(),
                AliquotaICMS = g.Select(x => x.AliquotaICMS).FirstOrDefault(),
                BaseCalculoICMSST = g.Select(x => x.BaseCalculoICMSST).FirstOrDefault(),
                ValorICMSST = g.Select(x => x.ValorICMSST).FirstOrDefault(),
                ValorICMSRessarcir = g.Sum(x => x.ValorICMSRessarcir).GetValueOrDefault()
            }).OrderBy(x => x.DataEmissao).ThenBy(x => x.NumeroNota).ToList();
        }

        private List<MV_DemonstrativoRessarcimentoIcmsSTMovimento> CarregarDadosMovimento()
        {
            List<MV_DemonstrativoRessarcimentoIcmsSTMovimento> listDemonstrativoIcmsStMovimento = new List<MV_DemonstrativoRessarcimentoIcmsSTMovimento>();

            var query = QueryMovimentoNotasItensRessarcimento();

            listDemonstrativoIcmsStMovimento = query.ToList();

            // Only sales compute the amount here; entry rows keep what the query returned, and
            // their empty rate strings are never parsed.
            if (filtros.TipoMovimento == TipoMovimento.Saidas)
            {
                decimal valorIcmsNormal, valorIcmsSubstituicao, valorIcmsRessarcir;

                foreach (var movimento in listDemonstrativoIcmsStMovimento)
                {
                    // Reset per row, so a row without ST ends with 0 rather than the previous
                    // row's value.
                    valorIcmsNormal = valorIcmsSubstituicao = valorIcmsRessarcir = 0;

                    // This rate is converted with the current culture, unlike the ST rate below.
                    if (Convert.ToDecimal(movimento.PercentualAliquotaICMSCompra) > 0)
                    {
                        // Example: base 100 at rate 12 gives 12 of normal ICMS.
                        valorIcmsNormal = FormatHelper.ValorDecimal((movimento.BaseCalculoICMSCompra * Convert.ToDecimal(movimento.PercentualAliquotaICMSCompra)) / 100, 3, 2);
                    }

                    // The ST rate is the database's text of a decimal ("18.00"), whatever the culture.
                    if (Convert.ToDecimal(movimento.PercentualAliquotaICMSSTCompra, System.Globalization.CultureInfo.InvariantCulture) > 0)
                    {
                        valorIcmsSubstituicao = FormatHelper.ValorDecimal((movimento.BaseCalculoICMSTCompra * Convert.ToDecimal(movimento.PercentualAliquotaICMSSTCompra, System.Globalization.CultureInfo.InvariantCulture)) / 100, 3, 2);
                    }

                    // Example: ST base 150 at 18.00 gives 27, minus normal 12 leaves 15 to
                    // reimburse; with no ST the amount stays 0 even when normal ICMS exists.
                    if (valorIcmsSubstituicao > 0)
                        valorIcmsRessarcir = valorIcmsSubstituicao - valorIcmsNormal;

                    movimento.ValorICMSRessarcir = valorIcmsRessarcir;
                }
            }

            return listDemonstrativoIcmsStMovimento;
        }

        /// <summary>
        /// Supplies data only to the subreport named Filtro, under the same name the report
        /// expects.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, Microsoft.Reporting.WebForms.SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", listFiltro));
            }
        }

        /// <summary>
        /// Returns every barcode row with no filter applied.
        /// </summary>
        private IQueryable<TAB_ProdutosCodigoBarra> QueryProdutosBarra()
        {
            var query = from bar in db.TAB_ProdutosCodigoBarra
                        select bar;

            return query;
        }

        private IQueryable<MV_NotasItensRessarcimento> QueryNotasItensRessarcimento()
        {
            IQueryable<MV_NotasItensRessarcimento> query;

            // Entries yield one row per purchase item, however many links it has, with zero bases
            // and empty rates since no calculation uses them.
            if (filtros.TipoMovimento == TipoMovimento.Entradas)
            {
                query = from ressar in db.TAB_NotasItensRessarcimentoICMSST
                        group ressar by new { ressar.CodNotasItensCompra } into g
                        select new MV_NotasItensRessarcimento
                        {
                            CodNotasItens = g.Key.CodNotasItensCompra,
                            BaseCalculoICMSCompra = 0,
                            PercentualAliquotaICMSCompra = "",
                            BaseCalculoICMSTCompra = 0,
                            PercentualAliquotaICMSSTCompra = "",
                        };
            }
            else
            {
                // The inner joins keep only links whose sale item and purchase item both exist.
                query = from ressar in db.TAB_NotasItensRessarcimentoICMSST
                        join it in db.TAB_NotasItens on ressar.CodNotasItensSaida equals it.Cod
                        join itCompra in db.TAB_NotasItens on ressar.CodNotasItensCompra equals itCompra.Cod
                        select new MV_NotasItensRessarcimento
                        {
                            // Rows are keyed by the sale item, so several purchase links for one
                            // sale later merge into one report row.
                            CodNotasItens = ressar.CodNotasItensSaida,
                            BaseCalculoICMSCompra = ((itCompra.ValorBase ?? 0) / itCompra.QuantidadeLiquida) * (ressar.Quantidade ?? 0),
                            PercentualAliquotaICMSCompra = itCompra.PercentualAliquotaICM,
                            BaseCalculoICMSTCompra = ((itCompra.BaseCalculoICMSubstituicao ?? 0) / itCompra.QuantidadeLiquida) * (ressar.Quantidade ?? 0),
                            PercentualAliquotaICMSSTCompra = itCompra.PercentualSubstituicaoTributaria.ToString()
                        };
            }

            return query;
        }
    }
}
