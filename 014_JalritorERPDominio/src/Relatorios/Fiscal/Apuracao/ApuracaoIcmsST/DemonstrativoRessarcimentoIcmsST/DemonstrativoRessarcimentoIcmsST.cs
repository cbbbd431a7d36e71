/*
 * Builds the ICMS-ST refund statement report for one company and period, either rendering it into
 * a web UpdatePanel or returning it as bytes. Both public entry points go through GerarRelatorio,
 * which stores the filters in a field, validates them, loads the movement rows, merges them per
 * invoice item and configures a report viewer with the main data source, a "Filtro" subreport and
 * two parameters. The filters field and listFiltro are shared state: the query methods read the
 * filters and the subreport callback reads listFiltro, so the filters must be stored before any
 * query runs. For outgoing movements the refund value of each row is recomputed in memory after
 * the query; otherwise the loaded value is kept.
 */
using Evvavex.Util;
using Microsoft.Reporting.WebForms;
using Jalritor.ERP.Dominio.Relatorios.Complementar;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.Apuracao.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Apuracao.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST
{
    public partial class DemonstrativoRessarcimentoIcmsST
    {
        private UpdatePanel upp;
        private FiltrosDemonstrativoRessarcimentoIcmsST filtros;
        private List<MV_DemonstrativoRessarcimentoIcmsST> listDemonstrativoIcmsST;
        private List<Filtro> listFiltro;
        /// <summary>
        /// Context used by every query here and for the ConfGeral setting read while building the
        /// report.
        /// </summary>
        private DataBaseEntities db = null;

        public DemonstrativoRessarcimentoIcmsST(UpdatePanel upp, DataBaseEntities db = null)
        {
            // A context passed by the caller is reused; when none is given, a new one is created
            // for this instance.
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;

            // Created once per instance, and CarregarDados only appends to it, so entries
            // accumulate if the same instance generates more than once.
            listFiltro = new List<Filtro>();
        }

        public void Gerar(FiltrosDemonstrativoRessarcimentoIcmsST filtros)
        {
            // Renders into the UpdatePanel received by the constructor; GerarBytes below returns
            // the rendered output instead.
            GerarRelatorio(filtros).Gerar(upp);
        }

        public byte[] GerarBytes(FiltrosDemonstrativoRessarcimentoIcmsST filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        private Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer GerarRelatorio(FiltrosDemonstrativoRessarcimentoIcmsST filtros)
        {
            // Stored before validation because CarregarDados and the query methods read the field
            // rather than a parameter.
            this.filtros = filtros;

            // A CodEmpresas of zero counts as no company. Each failed check throws a business rule
            // exception carrying the name of the offending property, taken from the lambda.
            if (filtros.CodEmpresas == 0)
                throw new RegraDeNegocioException("Empresa não informada.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosDemonstrativoRessarcimentoIcmsST>(x => x.CodEmpresas), null, 0));

            if (!filtros.DataInicial.HasValue)
                throw new RegraDeNegocioException("Data inicial não informada.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosDemonstrativoRessarcimentoIcmsST>(x => x.DataInicial), null, 0));

            if (!filtros.DataFinal.HasValue)
                throw new RegraDeNegocioException("Data final não informada.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosDemonstrativoRessarcimentoIcmsST>(x => x.DataFinal), null, 0));

            CarregarDados();

            // An empty result stops generation with an exception instead of producing an empty
            // report.
            if (listDemonstrativoIcmsST.Count == 0)
                throw new RegraDeNegocioException("Não encontrado documentos para apuração.");

            Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer rv = new Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer();
            rv.ReportDefinition = Rec_DemonstrativoRessarcimentoIcmsST.RL_DemonstrativoRessarcimentoIcmsST;

            // The subreport name "Filtro" must match the path tested in
            // LocalReport_SubreportProcessing, which supplies its data when the subreport is
            // processed.
            rv.SubreportDefinition.Add(new SubreportDefinition("Filtro", Jalritor.ERP.Dominio.Relatorios.Filtros.Rec_Filtro.Filtro));

            rv.ReportDataSource.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource("MV_DemonstrativoRessarcimentoIcmsST", listDemonstrativoIcmsST));

            rv.SubreportProcessing = LocalReport_SubreportProcessing;

            rv.CodEmpresaLogo = ConversorHelper.Int(filtros.CodEmpresas);

            // The movement type is passed as the text of its enum id, and the internal-operations
            // flag comes from the general configuration.
            rv.ReportParameter.Add("TipoMovimento", EnumHelper.RetornaIdDoEnumerado<TipoMovimento>(filtros.TipoMovimento).ToString());

            rv.ReportParameter.Add("RessarcimentoOperacoesInternas", db.ConfGeral.IncluirOperacoesInternasRessarcimentoICMSST.ToString());

            rv.ModoImpressao = filtros.ModoImpressao;

            return rv;
        }

        private void CarregarDados()
        {
            listFiltro.Add(new Filtro("Empresa:", filtros.Empresa));

            // Nullable dates are formatted with their default ToString, so the period text follows
            // the current culture.
            listFiltro.Add(new Filtro("Período:", string.Format("{0} - {1}", filtros.DataInicial.ToString(), filtros.DataFinal.ToString())));

            List<MV_DemonstrativoRessarcimentoIcmsSTMovimento> Movimento = CarregarDadosMovimento();

            // Grouping by CodNotasItens merges several movement rows of one invoice item into one
            // report line. Descriptive fields come from the first row of each group and only
            // ValorICMSRessarcir is summed, e.g. rows of 1.20 and 0.80 give 2.00. Lines are sorted
            // by issue date, then invoice number.
            listDemonstrativoIcmsST = (from mov in Movimento
                                       group mov by new { mov.CodNotasItens } into g
                                       select new MV_DemonstrativoRessarcimentoIcmsST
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
                                       })
                         .OrderBy(x => x.DataEmissao)
                         .ThenBy(x => x.NumeroNota)
                         .ToList();
        }

        private List<MV_DemonstrativoRessarcimentoIcmsSTMovimento> CarregarDadosMovimento()
        {
            List<MV_DemonstrativoRessarcimentoIcmsSTMovimento> Movimento = new List<MV_DemonstrativoRessarcimentoIcmsSTMovimento>();

            IQueryable<MV_DemonstrativoRessarcimentoIcmsSTMovimento> QueryMovimento = QueryMovimentoNotasItensRessarcimento();

            // Materialized before the loop so the refund value can be assigned to each object in
            // memory.
            Movimento = QueryMovimento.ToList();

            // Only outgoing movements are recalculated; incoming rows keep whatever refund value
            // the query produced.
            if (filtros.TipoMovimento == TipoMovimento.Saidas)
            {
                foreach (MV_DemonstrativoRessarcimentoIcmsSTMovimento item in Movimento)
                {
                    decimal PercentualDestinoCompra = default(decimal);
                    decimal PercentualDestinoVenda = default(decimal);
                    decimal ValorIcmsRessarcir = default(decimal);

                    // For a company in RS: unit ST base times internal rate over 100, rounded to 3
                    // places, then times quantity. Example: base 10.00, rate 18 gives 1.800, times
                    // 5 units gives 9.000.
                    if (item.EstadoEmpresa.Equals("RS"))
                    {
                        ValorIcmsRessarcir = (item.BaseCalculoICMSTCompraUnitario * Convert.ToDecimal(item.AliquotaInterna) / 100).Round(3) * item.Quantidade;
                    }
                    else
                    {
                        // Other states: the own ICMS of the purchase (base times purchase rate,
                        // rounded) is subtracted from the ST portion (unit ST base times ST rate,
                        // rounded, times quantity). Example: base 50 at 12% gives 6.000; unit ST
                        // base 12 at 18% gives 2.160, times 5 is 10.800; refund 4.800. Rates of
                        // zero skip their term.
                        if (Convert.ToDecimal(item.PercentualAliquotaICMSCompra) > 0)
                            PercentualDestinoCompra = (item.BaseCalculoICMSCompra * Convert.ToDecimal(item.PercentualAliquotaICMSCompra) / 100).Round(3);

                        if (Convert.ToDecimal(item.PercentualAliquotaICMSSTCompra) > 0)
                            PercentualDestinoVenda = (item.BaseCalculoICMSTCompraUnitario * Convert.ToDecimal(item.PercentualAliquotaICMSSTCompra) / 100).Round(3) * item.Quantidade;

                        // Without a positive ST portion the refund stays zero, even if the
                        // purchase ICMS is positive.
                        if (PercentualDestinoVenda > 0)
                            ValorIcmsRessarcir = PercentualDestinoVenda - PercentualDestinoCompra;
                    }

                    // Overwrites the loaded value; zero when no branch produced an amount.
                    item.ValorICMSRessarcir = ValorIcmsRessarcir;
                }
            }

            return Movimento;
        }

        /// <summary>
        /// Feeds the filter lines only to the subreport whose path is "Filtro"; any other subreport
        /// gets no data source here.
        /// </summary>
        void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", listFiltro));
            }
        }

        private IQueryable<TAB_ProdutosCodigoBarra> QueryProdutosBarra()
        {
            // Barcodes are ordered by Tipo, so a later FirstOrDefault picks the barcode with the
            // lowest type.
            IQueryable<TAB_ProdutosCodigoBarra> QueryProdutosBarra =
                        from bar in db.TAB_ProdutosCodigoBarra
                        orderby bar.Tipo
                        select bar;

            return QueryProdutosBarra;
        }

        private IQueryable<MV_NotasItensRessarcimento> QueryNotasItensRessarcimento()
        {
            IQueryable<MV_NotasItensRessarcimento> QueryRessarcimento;

            // Incoming movements: one row per purchase item present in the refund table, with zero
            // bases and empty rates since no refund is computed for this type.
            if (filtros.TipoMovimento == TipoMovimento.Entradas)
            {
                QueryRessarcimento = from ressar in db.TAB_NotasItensRessarcimentoICMSST
                                     group ressar by new { ressar.CodNotasItensCompra } into g
                                     select new MV_NotasItensRessarcimento
                                     {
                                         CodNotasItens = g.Key.CodNotasItensCompra,
                                         BaseCalculoICMSCompra = 0,
                                         PercentualAliquotaICMSCompra = "",
                                         BaseCalculoICMSTCompraUnitario = 0,
                                         PercentualAliquotaICMSSTCompra = ""
                                     };
            }
            else
            {
                // Outgoing movements: one row per refund link, keyed by the sale item and joined
                // to the purchase item. The purchase base is prorated to the refunded quantity,
                // e.g. 200 / 20 units times 5 gives 50. The unit ST base is zero when the purchase
                // ST base is null or zero, otherwise (retained + ST base) / QuantidadeLiquida,
                // e.g. (30 + 150) / 20 = 9.
                QueryRessarcimento =
                          from ressar in db.TAB_NotasItensRessarcimentoICMSST
                          join it in db.TAB_NotasItens on ressar.CodNotasItensSaida equals it.Cod
                          join itCompra in db.TAB_NotasItens on ressar.CodNotasItensCompra equals itCompra.Cod
                          select new MV_NotasItensRessarcimento
                          {
                              CodNotasItens = ressar.CodNotasItensSaida,
                              BaseCalculoICMSCompra = (itCompra.ValorBase ?? 0) / itCompra.QuantidadeLiquida * ressar.Quantidade,
                              PercentualAliquotaICMSCompra = itCompra.PercentualAliquotaICM,
                              BaseCalculoICMSTCompraUnitario = ((itCompra.BaseCalculoICMSubstituicao ?? 0) == 0 ?
                                                          0 : (itCompra.BaseCalculoICMSubstituicaoRetidoCompra ?? 0)
                                                            + (itCompra.BaseCalculoICMSubstituicao ?? 0)) / itCompra.QuantidadeLiquida,
                              PercentualAliquotaICMSSTCompra = itCompra.PercentualSubstituicaoTributaria.ToString()
                          };
            }

            return QueryRessarcimento;
        }
    }
}
