/*
 * Builds a printable assessment book report from a precomputed assessment model and renders it
 * either into a web UpdatePanel or to a byte array. GerarRelatorio first calls CarregarDados,
 * which splits the CFOP summary into entry and exit lists and derives a single row of debit,
 * credit and balance totals. It then registers data sources, subreport definitions and header
 * parameters, and reads the company name, CNPJ and state registration from the database. The
 * subreport handler runs later, during rendering, and reads the fields CarregarDados filled in. So
 * those fields must be loaded before rendering, and each new generation call overwrites them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Microsoft.Reporting.WebForms;
using System.Web.UI;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.Apuracao.ImpressaoApuracao.ModelView;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Apuracao.ImpressaoApuracao
{
    public class ImpressaoApuracao
    {

        #region Propriedades
        /// <summary>
        /// Used only by Gerar, which renders the report into this panel.
        /// </summary>
        private UpdatePanel upp;

        private FiltrosImpressaoApuracao filtros;

        /// <summary>
        /// Holds exactly one element, built in GeraValoresApuracao, because report data sources
        /// take collections.
        /// </summary>
        private List<MV_ValoresApuracao> valoresApuracao;

        private List<MV_ResumoCFOP> valoresCFOPEntrada;
        private List<MV_ResumoCFOP> valoresCFOPSaida;
        private List<MV_DebitosDifal> valoresDebitosDifal;

        private DataBaseEntities _db = null;

        #endregion

        #region Construtores

        /// <summary>
        /// When no context is passed in, the instance creates its own DataBaseEntities and uses it
        /// for the company lookups.
        /// </summary>
        public ImpressaoApuracao(UpdatePanel upp, DataBaseEntities db = null)
        {
            if(db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

            this.upp = upp;
        }

        #endregion

        #region Métodos Públicos

        /// <summary>
        /// Gera o relatório no update panel passado no construtor
        /// </summary>
        /// <param name="apuracao"></param>
        /// <param name="filtros"></param>
        public void Gerar(MV_ValoresApuracao apuracao, FiltrosImpressaoApuracao filtros)
        {
            // Renders into the panel given to the constructor; GerarBytes builds the same report
            // but returns its bytes.
            GerarRelatorio(apuracao, filtros).Gerar(upp);
        }

        /// <summary>
        /// Gera o relatório em bytes[] para ser usado da forma como desejar.
        /// </summary>
        /// <param name="apuracao"></param>
        /// <param name="filtros"></param>
        public byte[] GerarBytes(MV_ValoresApuracao apuracao, FiltrosImpressaoApuracao filtros)
        {
            return GerarRelatorio(apuracao, filtros).GerarBytes();
        }

        #endregion

        #region Métodos Privados

        private Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer GerarRelatorio(MV_ValoresApuracao apuracao, FiltrosImpressaoApuracao filtros)
        {
            // Must run before the data sources are added, because the lists passed to them are the
            // fields this call assigns.
            CarregarDados(apuracao, filtros);

            var relatorio = new Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer();
            relatorio.ReportDefinition = Dominio.Rec_Impressao.LivroApuracao;
            relatorio.ReportDataSource.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource("MV_ResumoCFOPEntradas", valoresCFOPEntrada));
            relatorio.ReportDataSource.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource("MV_ResumoCFOPSaidas", valoresCFOPSaida));
            relatorio.ReportDataSource.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource("MV_DebitosDifal", valoresDebitosDifal));
            relatorio.ReportDataSource.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource("MV_ValoresApuracao", valoresApuracao));
            relatorio.SubreportDefinition.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition("MV_AjustesOutrosDebitos", Dominio.Rec_Impressao.LivroApuracaoSubOutrosDebitos));
            relatorio.SubreportDefinition.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition("MV_AjustesEstornoCreditos", Dominio.Rec_Impressao.LivroApuracaoSubEstornoCreditos));
            relatorio.SubreportDefinition.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition("MV_AjustesOutrosCreditos", Dominio.Rec_Impressao.LivroApuracaoSubOutrosCreditos));
            relatorio.SubreportDefinition.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition("MV_AjustesEstornoDebitos", Dominio.Rec_Impressao.LivroApuracaoSubEstornoDebitos));
            relatorio.SubreportDefinition.Add(new Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition("MV_DebitosDifal", Dominio.Rec_Impressao.LivroApuracaoDebitosDifal));
            // Rendering calls this handler once for each subreport, and the handler supplies the
            // rows for the names registered above.
            relatorio.SubreportProcessing = new SubreportProcessingEventHandler(LocalReport_SubreportProcessing);
            relatorio.CodEmpresaLogo = filtros.CodEmpresas;

            #region Parametros
            // If no company has this code, FirstOrDefault returns null and the next line throws
            // NullReferenceException.
            var empresa = _db.TAB_Empresas.Where(e => e.Cod == filtros.CodEmpresas).Select(e => new { e.RazaoSocial, e.CNPJ, e.InscricaoEstadual }).FirstOrDefault();
            
            relatorio.ReportParameter.Add("Empresa", empresa.RazaoSocial);
            relatorio.ReportParameter.Add("CNPJ", FormatHelper.CNPJ(empresa.CNPJ));
            relatorio.ReportParameter.Add("IE", empresa.InscricaoEstadual);
            relatorio.ReportParameter.Add("Periodo", string.Format("{0} à {1}", FormatHelper.Data(filtros.DataInicial), FormatHelper.Data(filtros.DataFinal)));
            relatorio.ReportParameter.Add("Pagina", filtros.Pagina.ToString());
            // Sent as text for the report layout; GeraValoresApuracao also tests this value
            // against 0 and 1.
            relatorio.ReportParameter.Add("TransportarSaldoDevedor", filtros.TransportarSaldoDevedor.ToString());

            relatorio.ModoImpressao = filtros.ModoImpressao;
            #endregion

            return relatorio;
        }

        private void CarregarDados(MV_ValoresApuracao apuracao, FiltrosImpressaoApuracao filtros)
        {
            // Each CFOP summary row goes to the entry list or the exit list according to its Tipo.
            valoresCFOPEntrada = apuracao.ResumoCFOP.Where(x => x.Tipo == TipoOperacao.Entrada).ToList();
            valoresCFOPSaida = apuracao.ResumoCFOP.Where(x => x.Tipo == TipoOperacao.Saida).ToList();
            // Uses the model's own list, not a copy, so the main data source and the subreport
            // share it.
            valoresDebitosDifal = apuracao.DebitoDifal;
            valoresApuracao = GeraValoresApuracao(apuracao, filtros);
        }

        private List<MV_ValoresApuracao> GeraValoresApuracao(MV_ValoresApuracao apuracao, FiltrosImpressaoApuracao filtros)
        {
            var listaValoresApuracao = new List<MV_ValoresApuracao>();

            var valoresApuracao = new MV_ValoresApuracao();

            listaValoresApuracao.Add(valoresApuracao);

            decimal ajustesOutrosDebitos = 0;
            decimal ajustesEstornoDebitos = 0;
            decimal ajustesOutrosCreditos = 0;
            decimal ajustesEstornoCreditos = 0;
            decimal ajustesLancamentoRecolher = 0;

            if(apuracao.Ajustes != null)
            {
                // Each total sums Valor over the adjustments of one type; when Ajustes is null,
                // all five stay at zero.
                ajustesOutrosDebitos = apuracao.Ajustes.Where(x => x.TipoAjusteApuracao == TipoAjusteApuracao.OutrosDebitos).Select(x => x.Valor).Sum();
                ajustesEstornoDebitos = apuracao.Ajustes.Where(x => x.TipoAjusteApuracao == TipoAjusteApuracao.EstornoDebitos).Select(x => x.Valor).Sum();
                ajustesOutrosCreditos = apuracao.Ajustes.Where(x => x.TipoAjusteApuracao == TipoAjusteApuracao.OutrosCreditos).Select(x => x.Valor).Sum();
                ajustesEstornoCreditos = apuracao.Ajustes.Where(x => x.TipoAjusteApuracao == TipoAjusteApuracao.EstornoCreditos).Select(x => x.Valor).Sum();
                ajustesLancamentoRecolher = apuracao.Ajustes.Where(x => x.TipoAjusteApuracao == TipoAjusteApuracao.LancamentoRecolher).Select(x => x.Valor).Sum();
            }

            // The FCP amount is the part of the OutrosDebitos adjustments whose Codigo matches the
            // company's configured adjustment code.
            var valorDebitoFCPICMS = RetornaValorFCPICMS(apuracao.Ajustes, filtros.CodEmpresas);

            #region Cálculos dos Débitos
            // Example: exit debits 1000 with an FCP adjustment of 50 are printed as 950.
            valoresApuracao.ValorDebitoSaidas = apuracao.ValorDebitoSaidas - valorDebitoFCPICMS;

            // The FCP adjustment also counts in ajustesOutrosDebitos, so it is added back here.
            // Example: 950 + outros débitos 200 (FCP 50 included) + estorno créditos 30 gives
            // 1180, the same as 1000 + 150 + 30.
            valoresApuracao.ValorTotalDebitos = (apuracao.ValorDebitoSaidas - valorDebitoFCPICMS)
                                                + ajustesOutrosDebitos
                                                + ajustesEstornoCreditos
                                                + ajustesLancamentoRecolher;
            #endregion

            #region Cálculos dos Créditos
            valoresApuracao.ValorCreditoEntradas = apuracao.ValorCreditoEntradas;
            // The subtotal leaves out the previous credit balance; ValorTotalCreditos below adds
            // it.
            valoresApuracao.ValorSubTotalCreditos = apuracao.ValorCreditoEntradas + ajustesEstornoDebitos + ajustesOutrosCreditos;

            valoresApuracao.ValorSaldoCredorAnterior = apuracao.ValorSaldoCredorAnterior;

            valoresApuracao.ValorTotalCreditos = apuracao.ValorSaldoCredorAnterior + apuracao.ValorCreditoEntradas + ajustesEstornoDebitos + ajustesOutrosCreditos;
            #endregion

            #region Cálculos Finais
            // Only positive. Example: debits 1180 against credits 1000 give 180, and credits above
            // debits give 0.
            valoresApuracao.ValorSaldoDevedor = valoresApuracao.ValorTotalDebitos > valoresApuracao.ValorTotalCreditos ? valoresApuracao.ValorTotalDebitos - valoresApuracao.ValorTotalCreditos : 0;
            valoresApuracao.ValorSaldoDevedorAnterior = apuracao.ValorSaldoDevedorAnterior;
            // When TransportarSaldoDevedor is 0, the amount due is the current debit balance plus
            // the previous one. Example: 180 + 20 = 200. Any other value gives 0.
            valoresApuracao.ValorImpostoRecolher = filtros.TransportarSaldoDevedor == 0 ? valoresApuracao.ValorSaldoDevedor + apuracao.ValorSaldoDevedorAnterior : 0;
            // A credit balance appears only when credits exceed debits; when they are equal, both
            // balances are 0.
            valoresApuracao.ValorSaldoCredorTransportarMesSeguinte = valoresApuracao.ValorTotalCreditos > valoresApuracao.ValorTotalDebitos ? valoresApuracao.ValorTotalCreditos - valoresApuracao.ValorTotalDebitos : 0;
            // When TransportarSaldoDevedor is 1, the same 200 is carried to the next month
            // instead. A value other than 0 or 1 leaves both this and the amount due at zero.
            valoresApuracao.ValorSaldoDevedorTransportarMesSeguinte = filtros.TransportarSaldoDevedor == 1 ? valoresApuracao.ValorSaldoDevedor + apuracao.ValorSaldoDevedorAnterior : 0;
            #endregion
            
            // Sums ValorDestino over the DIFAL rows; a null list counts as 0.
            valoresApuracao.ValorDebitoDifal = apuracao.DebitoDifal != null ? apuracao.DebitoDifal.Sum(x => x.ValorDestino) : 0;
            // The amount collected outside the assessment combines the FCP debit with the DIFAL
            // debit.
            valoresApuracao.ValorRecolhidoRecolherExtraApuracao = valorDebitoFCPICMS + valoresApuracao.ValorDebitoDifal;

            // Keeps the list non-null, because the subreport handler filters it without a null
            // check.
            valoresApuracao.Ajustes = apuracao.Ajustes ?? new List<MV_Ajustes>();

            return listaValoresApuracao;
        }

        /// <summary>
        /// Looks up the company's FCP adjustment code. It returns 0 when the adjustments are null
        /// or the code is blank; otherwise it sums the OutrosDebitos adjustments whose Codigo
        /// equals that code. A null Codigo on such an adjustment would throw.
        /// </summary>
        private decimal RetornaValorFCPICMS(List<MV_Ajustes> ajustes, int codEmpresas)
        {
            decimal valorDebitoFCPICMS = 0;

            var codigoAjusteFCP = _db.TAB_Empresas.Where(x => x.Cod == codEmpresas)
                                                    .Select(x => x.CodigoAjusteApuracaoDebitoFCPICMS)
                                                    .FirstOrDefault();

            if (ajustes != null && !string.IsNullOrWhiteSpace(codigoAjusteFCP))
            {
                valorDebitoFCPICMS = ajustes.Where(x => x.TipoAjusteApuracao == TipoAjusteApuracao.OutrosDebitos && x.Codigo.Equals(codigoAjusteFCP))
                                            .Select(x => x.Valor).Sum();
            }
            return valorDebitoFCPICMS;
        }

        /// <summary>
        /// Pads the list with empty rows up to three. Example: with one row the loop runs for i = 2
        /// and 1 and adds two rows; with three or more rows it adds none.
        /// </summary>
        private void ComplementaAjustes(ref List<MV_Ajustes> ajustes)
        {
            for (int i = 3 - ajustes.Count(); i >= 1; i--)
            {
                ajustes.Add(new MV_Ajustes());
            }
        }
        #endregion

        /// <summary>
        /// Each subreport path is matched against the names registered in GerarRelatorio and gets
        /// its data from the single row built by GeraValoresApuracao. That row's Ajustes list is
        /// never null.
        /// </summary>
        void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            List<MV_Ajustes> listaAjustes;
            if (e.ReportPath == "filtro")
            {
            }
            else if(e.ReportPath == "MV_AjustesOutrosDebitos")
            {
                // The OutrosDebitos subreport also lists the LancamentoRecolher adjustments, which
                // are added to the debit total in the same way.
                listaAjustes = valoresApuracao.FirstOrDefault().Ajustes.Where(x => x.TipoAjusteApuracao == TipoAjusteApuracao.OutrosDebitos || x.TipoAjusteApuracao == TipoAjusteApuracao.LancamentoRecolher).ToList();
                
                // Lists with two or fewer rows are padded to three; a larger list passes
                // unchanged.
                if (listaAjustes.Count <= 2)
                {
                    ComplementaAjustes(ref listaAjustes);
                }
                
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_AjustesOutrosDebitos", listaAjustes));
            }
            else if (e.ReportPath == "MV_AjustesEstornoCreditos")
            {
                // Only the EstornoCreditos adjustments, padded in the same way.
                listaAjustes = valoresApuracao.FirstOrDefault().Ajustes.Where(x => x.TipoAjusteApuracao == TipoAjusteApuracao.EstornoCreditos).ToList();
                
                if (listaAjustes.Count <= 2)
                {
                    ComplementaAjustes(ref listaAjustes);
                }
                
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_AjustesEstornoCreditos", listaAjustes));
            }
            else if (e.ReportPath == "MV_AjustesOutrosCreditos")
            {
                // Only the OutrosCreditos adjustments, padded in the same way.
                listaAjustes = valoresApuracao.FirstOrDefault().Ajustes.Where(x => x.TipoAjusteApuracao == TipoAjusteApuracao.OutrosCreditos).ToList();
                
                if (listaAjustes.Count <= 2)
                {
                    ComplementaAjustes(ref listaAjustes);
                }
                
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_AjustesOutrosCreditos", listaAjustes));
            }
            else if (e.ReportPath == "MV_AjustesEstornoDebitos")
            {
                // Only the EstornoDebitos adjustments, padded in the same way.
                listaAjustes = valoresApuracao.FirstOrDefault().Ajustes.Where(x => x.TipoAjusteApuracao == TipoAjusteApuracao.EstornoDebitos).ToList();
                
                if (listaAjustes.Count <= 2)
                {
                    ComplementaAjustes(ref listaAjustes);
                }
                
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_AjustesEstornoDebitos", listaAjustes));
            }
            else if(e.ReportPath == "MV_DebitosDifal")
            {
                // Passes the model's DIFAL list unpadded, as loaded by CarregarDados.
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_DebitosDifal", valoresDebitosDifal));
            }
        }
    }
}
