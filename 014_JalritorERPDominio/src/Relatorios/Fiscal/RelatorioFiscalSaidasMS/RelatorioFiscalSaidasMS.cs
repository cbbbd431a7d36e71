/*
 * Builds a fiscal outbound-movement report: it checks the filters, loads movement and PDAGRO data
 * into lists held in fields, derives ICMS and tax summaries from those lists, and hands all of
 * them to a ReportViewer as named data sources. Gerar and GerarBytes both go through
 * GerarRelatorio, which stores the filters in a field before CarregarDados runs, because every
 * loader reads that field. The loaders must run in a set order: movement first, then the ICMS
 * summary, then PDAGRO, then the tax summary. The last two summaries read lists filled by earlier
 * steps.
 */
#region Diretivas

using Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFiscalSaidasMS.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Web.UI;

using static Evvavex.Util.ReflectionHelper;
using static Evvavex.Util.FormatHelper;
using static Evvavex.Util.ConversorHelper;
#endregion
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFiscalSaidasMS
{
    public partial class RelatorioFiscalSaidasMS
    {
        #region Construtor
        /// <summary>
        /// When no context is passed, the report creates and uses its own DataBaseEntities. The
        /// UpdatePanel is kept only for Gerar, which renders into it.
        /// </summary>
        public RelatorioFiscalSaidasMS(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;
            // listFiltro is created only here and CarregarDados appends to it, so each further
            // report built on the same instance adds to the filter rows already present.
            listFiltro = new List<Filtro>();
        }
        #endregion

        private UpdatePanel upp;
        private FiltrosRelatorioFiscalSaidasMS filtros;

        /// <summary>
        /// These four lists are filled by the Carregar* methods during GerarRelatorio and stay null
        /// until then. The report reads them as its data sources.
        /// </summary>
        List<MV_Movimento> listMovimento;
        List<MV_ResumoICMS> listResumoICMS;
        List<MV_ResumoImpostos> listResumoImpostos;
        List<MV_PDAGRO> listResumoPDAGRO;
        List<Filtro> listFiltro;

        DataBaseEntities db = null;

        /// <summary>
        /// Renders the report into the UpdatePanel given to the constructor.
        /// </summary>
        public void Gerar(FiltrosRelatorioFiscalSaidasMS filtros)
        {
            GerarRelatorio(filtros).Gerar(upp);
        }

        /// <summary>
        /// Builds the same report as Gerar but returns the rendered output as bytes, without using
        /// the UpdatePanel.
        /// </summary>
        public byte[] GerarBytes(FiltrosRelatorioFiscalSaidasMS filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        private ReportViewer GerarRelatorio(FiltrosRelatorioFiscalSaidasMS filtros)
        {
            // Stored before validation and loading, because CarregarDados and the loaders read
            // filtros from the field, not from a parameter.
            this.filtros = filtros;

            #region Validação Filtros

            // Checks run in a fixed order: company, start date, end date. The first failure
            // throws, and the AttributeValidation names the property that failed.
            if (filtros.CodEmpresas == 0)
                throw new RegraDeNegocioException("Empresa não informada.", new AttributeValidation(RecuperaNomeDaPropriedade<FiltrosRelatorioFiscalSaidasMS>(x => x.CodEmpresas)));

            if (!filtros.DataInicial.HasValue)
                throw new RegraDeNegocioException("Data Inicial não informada.", new AttributeValidation(RecuperaNomeDaPropriedade<FiltrosRelatorioFiscalSaidasMS>(x => x.DataInicial)));

            if (!filtros.DataFinal.HasValue)
                throw new RegraDeNegocioException("Data Final não informada.", new AttributeValidation(RecuperaNomeDaPropriedade<FiltrosRelatorioFiscalSaidasMS>(x => x.DataFinal)));

            #endregion

            CarregarDados();

            // The report is still built when only one of the two lists has rows. It is refused
            // only when there are neither movement lines nor PDAGRO credits.
            if (listMovimento.Count == 0 && listResumoPDAGRO.Count == 0)
                throw new RegraDeNegocioException("Não encontrado movimento para gerar o relatório.");

            ReportViewer report = new ReportViewer();
            report.ReportDefinition = Rec_RelatorioFiscalSaidasMS.RelatorioFiscalSaidasMS;

            // Each data source name is the name of its view-model type, and it has to match the
            // dataset name in the report definition.
            report.ReportDataSource.Add(new ReportDataSource(nameof(MV_Movimento), listMovimento));
            report.ReportDataSource.Add(new ReportDataSource(nameof(MV_ResumoICMS), listResumoICMS));
            report.ReportDataSource.Add(new ReportDataSource(nameof(MV_PDAGRO), listResumoPDAGRO));
            report.ReportDataSource.Add(new ReportDataSource(nameof(MV_ResumoImpostos), listResumoImpostos));

            report.SubreportDefinition.Add(new SubreportDefinition(nameof(Filtro), Rec_Filtro.Filtro));
            // The Filtro subreport gets its rows from LocalReport_SubreportProcessing, which
            // supplies listFiltro when the subreport is rendered.
            report.SubreportProcessing = LocalReport_SubreportProcessing;
            // The report receives the flag as the lowercase text "true" or "false".
            report.ReportParameter.Add("NaoIncluirCreditosFADEFE",
                                       filtros.NaoIncluirCreditoFADEFE.ToString().ToLower());

            report.CodEmpresaLogo = Int(filtros.CodEmpresas);

            report.ModoImpressao = filtros.ModoImpressao;
            report.OrientacaoImpressao = OrientacaoImpressao.Paisagem;
            report.Width = 41.9m;

            return report;
        }

        void CarregarDados()
        {
            // Company and period are always written to the filter rows. The product row is added
            // only when a product code above zero was chosen.
            listFiltro.Add(new Filtro("Empresa:", filtros.Empresa));
            listFiltro.Add(new Filtro("Período:", $"{Evvavex.Util.FormatHelper.Data(filtros.DataInicial)} - {Evvavex.Util.FormatHelper.Data(filtros.DataFinal)}"));

            if (filtros.CodProdutos > 0)
                listFiltro.Add(new Filtro("Produto:", filtros.Produto));

            CarregarDadosMovimento();
            CarregarDadosResumoICMS();
            CarregarDadosPDAGRO();
            CarregarDadosResumoImpostos();
        }

        /// <summary>
        /// Works out the credit and FADEFE values on each line, in place. Example with ValorICMS
        /// 1000: BaseCheia gives a presumed credit of 300 and FADEFE of 18, while BaseResuzida
        /// gives a granted credit of 150 and FADEFE of 9. Each step is rounded to 2 places. Lines
        /// of any other base type are left unchanged.
        /// </summary>
        void AjustaValoresCredito(ref List<MV_Movimento> movimento)
        {
            foreach (MV_Movimento lancamento in movimento)
            {
                switch (lancamento.TipoBaseCalculo)
                {
                    case TipoBaseCalculo.BaseCheia:
                        lancamento.ValorCreditoPresumido = Round(lancamento.ValorICMS * 30 / 100, 2);
                        lancamento.ValorFADEFE = Round(lancamento.ValorCreditoPresumido * 6 / 100, 2);
                        break;
                    case TipoBaseCalculo.BaseResuzida:
                        lancamento.ValorCreditoOutorgado = Round(lancamento.ValorICMS * 15 / 100, 2);
                        lancamento.ValorFADEFE = Round(lancamento.ValorCreditoOutorgado * 6 / 100, 2);
                        break;
                }
            }
        }

        void CarregarDadosResumoICMS()
        {
            List<MV_ResumoICMS> list = new List<MV_ResumoICMS>();
            // Lines without ICMS take no credit and are left out. Every remaining line that is not
            // BaseCheia is counted under the granted-credit heading.
            List<MV_Movimento> movimento = listMovimento.Where(x => x.TipoBaseCalculo != TipoBaseCalculo.SemICMS).ToList();

            foreach (MV_Movimento mov in movimento)
            {
                // The summary shows ICMS net of the credit. For example, a BaseCheia line with
                // ICMS 1000 and presumed credit 300 adds 700 to the "CRÉDITO PRESUMIDO (30%)" row.
                if (mov.TipoBaseCalculo == TipoBaseCalculo.BaseCheia)
                    list.Add(new MV_ResumoICMS
                    {
                        DescricaoImposto = "CRÉDITO PRESUMIDO (30%)",
                        ValorBaseCalculoICMS = mov.ValorBaseICMS,
                        ValorICMS = mov.ValorICMS - mov.ValorCreditoPresumido
                    });
                else
                    list.Add(new MV_ResumoICMS
                    {
                        DescricaoImposto = "CRÉDITO OUTORGADO (15%)",
                        ValorBaseCalculoICMS = mov.ValorBaseICMS,
                        ValorICMS = mov.ValorICMS - mov.ValorCreditoOutorgado
                    });
            }

            // Lines are summed into one row per description, so there are at most two rows. An
            // empty movement list gives an empty summary.
            var listAgrupada = list.GroupBy(icms => new { icms.DescricaoImposto })
                                   .Select(g => new MV_ResumoICMS
                                   {
                                       DescricaoImposto = g.Key.DescricaoImposto,
                                       ValorBaseCalculoICMS = g.Sum(x => x.ValorBaseCalculoICMS),
                                       ValorICMS = g.Sum(x => x.ValorICMS)
                                   });

            // Sorting by description in descending order puts the PRESUMIDO row ahead of the
            // OUTORGADO row.
            listResumoICMS = listAgrupada.OrderByDescending(x => x.DescricaoImposto).ToList();
        }

        /// <summary>
        /// Always produces eight rows in a fixed order, and that order is how they appear in the
        /// report. Most rows split sales from returns. The return total goes through Absoluto
        /// before it is subtracted, so returns reduce the net value whatever sign they are stored
        /// with.
        /// </summary>
        void CarregarDadosResumoImpostos()
        {
            List<MV_ResumoImpostos> list = new List<MV_ResumoImpostos>();

            // Example: sales ICMS of 1000 and returns summing to -200 give a return value of 200
            // and a net value of 800.
            decimal vendaIcms = listMovimento.Where(mov => !mov.Devolucao).Select(mov => mov.ValorICMS).Sum(valor => (decimal?)valor) ?? 0;
            decimal devolucaoIcms = Absoluto(listMovimento.Where(mov => mov.Devolucao).Select(mov => mov.ValorICMS).Sum(valor => (decimal?)valor) ?? 0);
            decimal liquidoIcms = vendaIcms - devolucaoIcms;
            list.Add(new MV_ResumoImpostos
            {
                DescricaoImposto = "VALOR TOTAL ICMS",
                ValorVenda = vendaIcms,
                ValorDevolucao = devolucaoIcms,
                ValorLiquido = liquidoIcms
            });

            decimal vendaCreditoPresumido = listMovimento.Where(mov => mov.TipoBaseCalculo == TipoBaseCalculo.BaseCheia &&
                                                                       !mov.Devolucao)
                                                         .Select(mov => mov.ValorCreditoPresumido).Sum(valor => (decimal?)valor) ?? 0;

            decimal devolucaoCreditoPresumido = Absoluto(listMovimento.Where(mov => mov.TipoBaseCalculo == TipoBaseCalculo.BaseCheia &&
                                                                                    mov.Devolucao)
                                                                      .Select(mov => mov.ValorCreditoPresumido).Sum(valor => (decimal?)valor) ?? 0);

            decimal liquidoCreditoPresumido = vendaCreditoPresumido - devolucaoCreditoPresumido;
            list.Add(new MV_ResumoImpostos
            {
                DescricaoImposto = "CRÉDITO PRESUMIDO (30%)",
                ValorVenda = vendaCreditoPresumido,
                ValorDevolucao = devolucaoCreditoPresumido,
                ValorLiquido = liquidoCreditoPresumido
            });

            decimal vendaCreditoOutorgado = listMovimento.Where(mov => mov.TipoBaseCalculo == TipoBaseCalculo.BaseResuzida &&
                                                                       !mov.Devolucao)
                                                         .Select(mov => mov.ValorCreditoOutorgado).Sum(valor => (decimal?)valor) ?? 0;

            decimal devolucaoCreditoOutorgado = Absoluto(listMovimento.Where(mov => mov.TipoBaseCalculo == TipoBaseCalculo.BaseResuzida &&
                                                                                    mov.Devolucao)
                                                                      .Select(mov => mov.ValorCreditoOutorgado).Sum(valor => (decimal?)valor) ?? 0);

            decimal liquidoCreditoOutorgado = vendaCreditoOutorgado - devolucaoCreditoOutorgado;
            list.Add(new MV_ResumoImpostos
            {
                DescricaoImposto = "CRÉDITO OUTORGADO (15%)",
                ValorVenda = vendaCreditoOutorgado,
                ValorDevolucao = devolucaoCreditoOutorgado,
                ValorLiquido = liquidoCreditoOutorgado
            });

            // listResumoPDAGRO must already be loaded at this point, which is why
            // CarregarDadosPDAGRO runs before this method. The PDAGRO row and the amount-to-pay
            // row below it fill only ValorLiquido.
            decimal liquidoCreditoPDAGRO = listResumoPDAGRO.Select(x => x.Valor).Sum(valor => (decimal?)valor) ?? 0;
            list.Add(new MV_ResumoImpostos
            {
                DescricaoImposto = "CRÉDITO PDAGRO:",
                ValorLiquido = liquidoCreditoPDAGRO
            });

            // Example: net ICMS of 800, presumed credit of 210, granted credit of 0 and PDAGRO of
            // 50 leave 540 to pay.
            decimal liquidoIcmsRecolher = liquidoIcms - liquidoCreditoPresumido - liquidoCreditoOutorgado - liquidoCreditoPDAGRO;
            list.Add(new MV_ResumoImpostos
            {
                DescricaoImposto = "ICMS LÍQUIDO RECOLHER:",
                ValorLiquido = liquidoIcmsRecolher
            });

            // FADEFE is summed from the values already stored on each line, with no filter by base
            // type.
            decimal vendaFADEFE = listMovimento.Where(mov => !mov.Devolucao).Select(mov => mov.ValorFADEFE).Sum(valor => (decimal?)valor) ?? 0;
            decimal devolucaoFADEFE = Absoluto(listMovimento.Where(mov => mov.Devolucao).Select(mov => mov.ValorFADEFE).Sum(valor => (decimal?)valor) ?? 0);
            decimal vendaLiquidoFADEFE = vendaFADEFE - devolucaoFADEFE;
            list.Add(new MV_ResumoImpostos
            {
                DescricaoImposto = "VALOR FADEFE (6%):",
                ValorVenda = vendaFADEFE,
                ValorDevolucao = devolucaoFADEFE,
                ValorLiquido = vendaLiquidoFADEFE
            });


            decimal vendaFUNDERSUL = listMovimento.Where(x => !x.Devolucao).Select(x => x.ValorFUNDERSUL).Sum(valor => (decimal?)valor) ?? 0;
            decimal devolucaoFUNDERSUL = Absoluto(listMovimento.Where(x => x.Devolucao).Select(x => x.ValorFUNDERSUL).Sum(valor => (decimal?)valor) ?? 0);
            decimal liquidoFUNDERSUL = vendaFUNDERSUL - devolucaoFUNDERSUL;
            list.Add(new MV_ResumoImpostos
            {
                DescricaoImposto = "VALOR FUNDERSUL:",
                ValorVenda = vendaFUNDERSUL,
                ValorDevolucao = devolucaoFUNDERSUL,
                ValorLiquido = liquidoFUNDERSUL
            });


            decimal vendaFUNDEMS = listMovimento.Where(x => !x.Devolucao).Select(x => x.ValorFUNDEMS).Sum(valor => (decimal?)valor) ?? 0;
            decimal devolucaoFUNDEMS = Absoluto(listMovimento.Where(x => x.Devolucao).Select(x => x.ValorFUNDEMS).Sum(valor => (decimal?)valor) ?? 0);
            decimal liquidoFUNDEMS = vendaFUNDEMS - devolucaoFUNDEMS;
            list.Add(new MV_ResumoImpostos
            {
                DescricaoImposto = "VALOR FUNDEMS:",
                ValorVenda = vendaFUNDEMS,
                ValorDevolucao = devolucaoFUNDEMS,
                ValorLiquido = liquidoFUNDEMS
            });

            listResumoImpostos = list;
        }

        /// <summary>
        /// Only the subreport whose path is "Filtro" receives data, and that data is listFiltro.
        /// Any other subreport path gets no data source from this handler.
        /// </summary>
        void LocalReport_SubreportProcessing(object sender, Microsoft.Reporting.WebForms.SubreportProcessingEventArgs e)
        {
            Microsoft.Reporting.WebForms.ReportDataSource dataSource;
            switch (e.ReportPath)
            {
                case nameof(Filtro):
                    dataSource = new Microsoft.Reporting.WebForms.ReportDataSource(nameof(Filtro), listFiltro);
                    e.DataSources.Add(dataSource);
                    break;
            }
        }
    }
}
