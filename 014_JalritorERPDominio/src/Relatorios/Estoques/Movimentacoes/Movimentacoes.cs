/*
 * Builds a stock movement report. Gerar and GerarBytes store the filters and call GerarRelatorio.
 * GerarRelatorio gets a report viewer and an AppDomain from CarregaRelatorioAppDomain, then loads
 * every data list through CarregaDadosRelatorio. It then fills in parameters and subreport
 * definitions according to the filter options, renders the report and passes the rendered stream
 * to GerarReport. The filters, the loaded lists and the AppDomain are held in fields shared
 * between these steps. Both entry points unload that AppDomain in their finally blocks, so it must
 * have been assigned by GerarRelatorio before then.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Web;
using Microsoft.Reporting.WebForms;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using System.Data;
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.Util.Report;
using Jalritor.ERP.Dominio.Repositorio;
using System.Web.UI;
using ReportViewer = Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer;
using ReportDataSource = Jalritor.Util.Report.ReportDataSource;
using SubreportDefinition = Jalritor.ERP.Dominio.Relatorios.Impressao.SubreportDefinition;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes {
    [Serializable]
    public partial class Movimentacoes {

        /// <summary>
        /// Excluded from serialization of this [Serializable] class, so after deserialization the
        /// panel reference is null.
        /// </summary>
        [NonSerialized]
        private UpdatePanel _upp;
        /// <summary>
        /// upp is stored whichever branch runs, because its assignment sits after the
        /// single-statement else body rather than inside it.
        /// </summary>
        public Movimentacoes(UpdatePanel upp, DataBaseEntities db = null) {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities(); _upp = upp;
        }

        /// <summary>
        /// Excluded from serialization like the update panel; the constructor sets it to the given
        /// context or to a new DataBaseEntities.
        /// </summary>
        [NonSerialized]
        private DataBaseEntities _db = null;
        /// <summary>
        /// Set through the out parameter in GerarRelatorio and unloaded in the finally blocks of
        /// Gerar and GerarBytes.
        /// </summary>
        AppDomain _casPolicyEnabledDomain = null;

        /// <summary>
        /// Kept in a field so the loading and grouping methods can read the filter options without
        /// passing them along.
        /// </summary>
        private FiltrosMovimentacoes filtros;
        /// <summary>
        /// Base row set materialized by CarregaMovimentacoesItens; CarregaMovimentacoesNotas groups
        /// it into per-note rows.
        /// </summary>
        private List<MV_MovimentacoesItens> listaMovimentacoesItens;
        private List<MV_MovimentacoesNotas> listaMovimentacoesNotas;
        private List<MV_MovimentacoesLotes> listaMovimentacoesLotes;
        private List<MV_MovimentacoesProdutos> listaMovimentacoesProdutos;
        private List<MV_MovimentacoesClientes> listaMovimentacoesClientes;
        private List<MV_MovimentacoesResumoProdutos> movimentacoesResumoProdutos;
        private List<MV_MovimentacoesLotes> listaMovimentacoesLotesResumoGrades;
        private List<MV_MovimentacoesLotes> movimentacoesLotesResumoProdutos;
        private List<MV_ResumoVendedores> listaResumoVendedores;
        private List<MV_ResumoClientesSemVenda> listaClientesSemVenda;
        private List<MV_MovimentacoesFormasPagamento> listaMovimentacoesFormasPagamento;
        private List<MV_ResumoCentrosCusto> resumoCentrosCustos;
        private List<MV_ResumoCategoriaProdutos> listaResumoCategoriaProdutos;
        private List<MV_ResumoProdutos> listaResumoProdutos;
        private List<MV_ResumoTabelaPreco> listaResumoTabelaPreco;
        private List<MV_ResumoMarcas> listaResumoMarcas;
        private List<MV_ResumoGrupos> listaResumoGrupos;
        private List<MV_ResumoGrupoSimilaridade> listaResumoGrupoSimilaridade;
        private List<MV_ResumoCondicoesPagamento> listaResumoCondicoesPagamento;
        private List<MV_MovimentacoesFormasPagamento> listaResumoFormasPagamento;
        private List<Filtro> listFiltros;

        /// <summary>
        /// Entry point that validates and adjusts the filters before generating; on success the
        /// viewer returned by GerarRelatorio is discarded.
        /// </summary>
        public void Gerar(FiltrosMovimentacoes filtros) {
            this.filtros = filtros;
            // A missing initial date raises a warning tied to the DataInicial property, and
            // nothing is queried.
            if (!filtros.DataInicial.HasValue) {
                throw new RegraDeNegocioException("Data Inicial não informada. É necessário informar a data inicial para gerar o relatório", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosMovimentacoes>(x => x.DataInicial))).asWarning();
            }

            // When time filtering is on and the final date's time is 00:00, it moves to 23:59 of
            // the same day, so the whole final day is included; a final value at midnight becomes
            // that date at 23:59.
            if (filtros.DataHora && FormatHelper.Hora(ConversorHelper.String(filtros.DataFinal), FormatHelper.FormatHoraMinuto.ApenasHoraMinuto) == "00:00")
                filtros.DataFinal = ConversorHelper.Date(string.Format("{0} {1}", FormatHelper.Data(filtros.DataFinal), "23:59"));

            try {
                GerarRelatorio(filtros);
            } catch (RegraDeNegocioException re) {
                throw new RegraDeNegocioException(re.Message);
            } catch (Exception e) {
                throw new RegraDeNegocioException(new GerarReport().RetornaErro(e));
            } finally {
                AppDomain.Unload(_casPolicyEnabledDomain);
            }
        }

        /// <summary>
        /// Same flow as Gerar but returns the rendered bytes; it neither checks DataInicial nor
        /// pushes a midnight final date to 23:59.
        /// </summary>
        public byte[] GerarBytes(FiltrosMovimentacoes filtros) {
            this.filtros = filtros;
            byte[] retorno;
            try {
                // GerarRelatorio already renders and opens the report once; the bytes returned
                // here come from a further GerarBytes call on the same viewer.
                retorno = GerarRelatorio(filtros).GerarBytes();
            } catch (RegraDeNegocioException re) {
                throw new RegraDeNegocioException(re.Message);
            } catch (Exception e) {
                retorno = null;
                throw new RegraDeNegocioException(new GerarReport().RetornaErro(e));
            } finally {
                AppDomain.Unload(_casPolicyEnabledDomain);
            }
            return retorno;
        }

        /// <summary>
        /// Read from ConfGeral on each run; it selects both the loader (CarregaResumoProdutosPesos
        /// or CarregaResumoProdutos) and the ResumoProdutos subreport definition, so the two
        /// choices stay in step.
        /// </summary>
        private bool MostrarPesoResumoProdutosRelatorioMovimentacoes;

        private ReportViewer GerarRelatorio(FiltrosMovimentacoes filtros) {
            // The AppDomain created here is what the callers' finally blocks unload.
            var reportBase = new ReportViewer().CarregaRelatorioAppDomain(out _casPolicyEnabledDomain);

            // Must be set before CarregaDadosRelatorio, which branches on it when loading the
            // product summary.
            MostrarPesoResumoProdutosRelatorioMovimentacoes = _db.ConfGeral.MostrarPesoResumoProdutosRelatorioMovimentacoes == 1;
            // Throws a warning when no movement items match, so the viewer setup below is skipped
            // for empty results.
            CarregaDadosRelatorio();

            reportBase.ReportDefinition = Rec_Movimentacoes.Movimentacoes_Geral;

            // Nothing is added to this list; data reaches the report through the subreport
            // processing callback assigned below.
            List<ReportDataSource> rds = new List<ReportDataSource>();
            List<Jalritor.Util.Report.SubreportDefinition> subreportDefinition = new List<Jalritor.Util.Report.SubreportDefinition>();
            Dictionary<string, string> reportParameter = new Dictionary<string, string>();

            // Payment forms and cost centers can only be shown when Analise is "N"; for any other
            // value both parameters are False whatever the filter says.
            bool mostrarFormasPagamento = false;
            bool mostrarCentrosCusto = false;
            if (filtros.Analise == "N") {
                mostrarFormasPagamento = filtros.MostrarFormasPagamento;
                mostrarCentrosCusto = filtros.MostrarCentrosCusto;
            }


            // Every parameter is passed as a string, with booleans rendered by ToString as "True"
            // or "False".
            reportParameter.Add("Analise", filtros.Analise);
            // The analysis type is sent as the enum's id from RetornaIdDoEnumerado, not as its
            // name.
            reportParameter.Add("TipoAnalise", filtros.TipoAnalise.RetornaIdDoEnumerado<TipoAnalise>().ToString());
            reportParameter.Add("MostrarMensagem", filtros.MostrarMensagem.ToString());
            reportParameter.Add("MostrarMotivoCancelamento", filtros.MostrarMotivoCancelamento.ToString());
            reportParameter.Add("MostrarLotes", filtros.MostrarLotesGrades.ToString());
            reportParameter.Add("MostrarFormasPagamento", mostrarFormasPagamento.ToString());
            reportParameter.Add("MostrarCentrosCusto", mostrarCentrosCusto.ToString());
            reportParameter.Add("ResumoNaturezas", filtros.ResumoNaturezas.ToString());
            reportParameter.Add("ResumoProdutos", filtros.ResumoProdutos.ToString());
            reportParameter.Add("ResumoCentrosCusto", filtros.ResumoCentrosCusto.ToString());
            reportParameter.Add("ResumoCategoriaProdutos", filtros.ResumoCategoriaProdutos.ToString());
            reportParameter.Add("ResumoGrades", filtros.ResumoGrades.ToString());
            reportParameter.Add("ResumoVendedores", filtros.ResumoVendedores.ToString());
            reportParameter.Add("ResumoClientesSemVenda", filtros.ResumoClientesSemVenda.ToString());
            reportParameter.Add("ResumoTabelaPreco", filtros.ResumoTabelaPreco.ToString());
            reportParameter.Add("ResumoMarcas", filtros.ResumoMarcas.ToString());
            reportParameter.Add("ResumoGrupos", filtros.ResumoGrupos.ToString());
            reportParameter.Add("ResumoGrupoSimilaridade", filtros.ResumoGrupoSimilaridade.ToString());
            reportParameter.Add("MostrarEnderecoCliente", filtros.MostrarEnderecoCliente.ToString());
            reportParameter.Add("MostrarTelefoneCliente", filtros.MostrarTelefoneCliente.ToString());
            reportParameter.Add("ImprimirFiltrosUtilizados", filtros.ImprimirFiltrosUtilizados.ToString());
            reportParameter.Add("MostrarCategorias", filtros.MostrarCategorias.ToString());
            reportParameter.Add("MostrarGrupoSimilaridade", filtros.MostrarGrupoSimilaridade.ToString());
            reportParameter.Add("ResumoCondicoesPagamento", filtros.ResumoCondicoesPagamento.ToString());

            // The value format is derived from the configured number of decimal places and passed
            // to the report as a parameter.
            int numCasasDecimais = ConversorHelper.Int(_db.ConfGeral.NumeroCasasDecimaisValor);
            string formatoCasasDecimais = FormatHelper.FormatoStringValor(numCasasDecimais, 2);
            reportParameter.Add("FormatoCasasDecimais", formatoCasasDecimais);


            // The analytic type registers the detailed note, product and client subreports, plus
            // one item breakdown chosen by Analise: "N", "P" or "C".
            if (filtros.TipoAnalise == TipoAnalise.Analitica) {
                subreportDefinition.Add(new SubreportDefinition("MovimentacoesNotas", Rec_Movimentacoes.MovimentacoesNotas));
                subreportDefinition.Add(new SubreportDefinition("MovimentacoesProdutos", Rec_Movimentacoes.MovimentacoesProdutos));
                subreportDefinition.Add(new SubreportDefinition("MovimentacoesClientes", Rec_Movimentacoes.MovimentacoesClientes));

                if (filtros.Analise == "N") {
                    
                    subreportDefinition.Add(new SubreportDefinition("MovimentacoesNotasItens", Rec_Movimentacoes.MovimentacoesNotasItens));
                } else if (filtros.Analise == "P") {
                    subreportDefinition.Add(new SubreportDefinition("MovimentacoesProdutosNotasItens", Rec_Movimentacoes.MovimentacoesProdutosNotasItens));
                    // Registers the ResumoProdutosGrades definition under the name
                    // ResumoGradesProduto; the same definition is added again below under its own
                    // name.
                    subreportDefinition.Add(new SubreportDefinition("ResumoGradesProduto", Rec_Movimentacoes.ResumoProdutosGrades));
                } else if (filtros.Analise == "C") {
                    subreportDefinition.Add(new SubreportDefinition("MovimentacoesClientesNotasItens", Rec_Movimentacoes.MovimentacoesClientesNotasItens));
                }

            } else if (filtros.TipoAnalise == TipoAnalise.Sintetica) {
                // The synthetic type reuses the same subreport names with synthetic definitions,
                // so the main report's references stay the same.
                subreportDefinition.Add(new SubreportDefinition("MovimentacoesNotas", Rec_Movimentacoes.MovimentacoesNotasSintetico));
                subreportDefinition.Add(new SubreportDefinition("MovimentacoesProdutos", Rec_Movimentacoes.MovimentacoesProdutosSintetico));
                subreportDefinition.Add(new SubreportDefinition("MovimentacoesClientes", Rec_Movimentacoes.MovimentacoesClientesSintetico));

                if (filtros.Analise == "N") {
                    // Only the synthetic type combined with Analise "N" sets a custom width of
                    // 21.5.
                    reportBase.Width = 21.5m;
                }

            }
            // These subreports are registered only for Analise "N", matching the payment form and
            // cost center parameters above.
            if (filtros.Analise == "N") {
                subreportDefinition.Add(new SubreportDefinition("MovimentacoesFormasPagamento", Rec_Movimentacoes.MovimentacoesFormasPagamento));
                subreportDefinition.Add(new SubreportDefinition("MovimentacoesCentroCusto", Rec_Movimentacoes.MovimentacoesCentroCusto));
            }
            // The summary subreports from here on are registered on every run, whatever
            // TipoAnalise and Analise are.
            subreportDefinition.Add(new SubreportDefinition("ResumoFormasPagamento", Rec_Movimentacoes.ResumoFormasPagamento));
            subreportDefinition.Add(new SubreportDefinition("ResumoProdutosGrades", Rec_Movimentacoes.ResumoProdutosGrades));
            subreportDefinition.Add(new SubreportDefinition("ResumoCentrosCusto", Rec_Movimentacoes.ResumoCentrosCusto));
            subreportDefinition.Add(new SubreportDefinition("ResumoCategoriaProdutos", Rec_Movimentacoes.ResumoCategoriaProdutos));
            subreportDefinition.Add(new SubreportDefinition("ResumoNaturezas", Rec_Movimentacoes.ResumoNaturezas));
            subreportDefinition.Add(new SubreportDefinition("ResumoVendedores", Rec_Movimentacoes.ResumoVendedores));
            subreportDefinition.Add(new SubreportDefinition("ResumoClientesSemVenda", Rec_Movimentacoes.ResumoClientesSemVenda));
            subreportDefinition.Add(new SubreportDefinition("ResumoTabelaPreco", Rec_Movimentacoes.ResumoTabelaPreco));
            subreportDefinition.Add(new SubreportDefinition("ResumoMarcas", Rec_Movimentacoes.ResumoMarcas));
            subreportDefinition.Add(new SubreportDefinition("ResumoGrupos", Rec_Movimentacoes.ResumoGrupos));
            subreportDefinition.Add(new SubreportDefinition("ResumoGrupoSimilaridade", Rec_Movimentacoes.ResumoGrupoSimilaridade));
            subreportDefinition.Add(new SubreportDefinition("ResumoCondicoesPagamento", Rec_Movimentacoes.ResumoCondicoesPagamento));
            subreportDefinition.Add(new SubreportDefinition("MovimentacoesLotes", Rec_Movimentacoes.MovimentacoesLotes));
            // Both branches register the name ResumoProdutos, but with the weighted or the plain
            // definition depending on the configuration flag.
            if (this.MostrarPesoResumoProdutosRelatorioMovimentacoes)
                subreportDefinition.Add(new SubreportDefinition("ResumoProdutos", Rec_Movimentacoes.ResumoProdutosPesos));
            else
                subreportDefinition.Add(new SubreportDefinition("ResumoProdutos", Rec_Movimentacoes.ResumoProdutos));
            subreportDefinition.Add(new SubreportDefinition("Filtro", Rec_Filtro.Filtro));



            reportBase.ReportDataSource = rds;
            reportBase.SubreportDefinition = subreportDefinition;
            reportBase.ReportParameter = reportParameter;
            // Subreport data is supplied through this callback.
            reportBase.SubreportProcessing = LocalReport_SubreportProcessing;
            reportBase.ModoImpressao = filtros.ModoImpressao;
            // Logo company: the first selected company if any; otherwise the session company when
            // above zero; otherwise 1.
            if (filtros.CodEmpresas != null && filtros.CodEmpresas.Count > 0)
                reportBase.CodEmpresaLogo = filtros.CodEmpresas[0];
            else
                reportBase.CodEmpresaLogo = ConversorHelper.Int(_db.SessionUser.CodEmpresa) > 0 ? ConversorHelper.Int(_db.SessionUser.CodEmpresa) : 1;

            // Depends on HttpContext.Current, so generation has to run within a web request.
            reportBase.caminhoSistema = HttpContext.Current.Server.MapPath("");


            // Renders the report, then passes the bytes to GerarReport bound to the update panel,
            // using the viewer's mime type and extension. The viewer is returned so GerarBytes can
            // request the bytes.
            MemoryStream ms = new MemoryStream(reportBase.GerarBytes());
            new GerarReport(_upp).asAbrirReportAppDomain(reportBase.mimeType, reportBase.extension).Gerar(ms);
            return reportBase;
        }

        #region MovimentacaoItens
        /// <summary>
        /// Loads every list the subreports use; item rows come first because the other loaders and
        /// adjustments run after them.
        /// </summary>
        private void CarregaDadosRelatorio() {
            CarregaFiltros();

            // Without matching items the run stops here with a warning and no other list is
            // loaded.
            CarregaMovimentacoesItens();
            if (listaMovimentacoesItens.Count == 0)
                throw new RegraDeNegocioException("Nenhum registro encontrado.").asWarning();



            CarregaMovimentacoesNotas();
            CarregaMovimentacoesLotes();
            CarregaMovimentacoesProdutos();
            CarregaMovimentacoesClientes();
            CarregaMovimentacoesResumoProdutos();
            CarregaResumoVendedores();
            CarregaResumoClientesSemVenda();
            CarregaResumoTabelaPreco();
            CarregaResumoMarcas();
            CarregaResumoGrupos();
            CarregaResumoGrupoSimilaridade();
            // The adjustments run after the note, lot, product, client and summary lists have been
            // loaded.
            AjustaItensComLoteGradeUnico();
            AjustaItensComLoteGrade();
            AjustaProdutosComLoteGrade();
            CarregaFormasPagamentoNota();
            CarregaResumoFormasPagamento();
            CarregaResumoCondicoesPagamento();

            CarregaCentrosCustoNota();

            CarregaResumoCategoriaProdutos();

            // Mirrors the subreport choice in GerarRelatorio, so the loaded product summary
            // matches the registered definition.
            if (MostrarPesoResumoProdutosRelatorioMovimentacoes)
                CarregaResumoProdutosPesos();
            else
                CarregaResumoProdutos();


        }

        /// <summary>
        /// ToList runs the query once; later groupings work on this in-memory list instead of
        /// querying again.
        /// </summary>
        private void CarregaMovimentacoesItens() {
            listaMovimentacoesItens = QueryMovimentacoesItens().ToList();
        }

        private void CarregaMovimentacoesNotas() {


            // One row per distinct combination of note-level fields: items of the same note with,
            // say, different MensagemNota values would yield separate rows. Quantities treat a
            // null QuantidadeLiquida as 0, so items with 2, null and 3 give QuantidadeTotal 5.
            var movimentacaoNotas = listaMovimentacoesItens.GroupBy(it => new { it.CodNotas, it.CodEmpresas, it.NumeroNota, it.CodClientes, it.Cliente, it.DataEmissao, it.CodNaturezaOperacao, it.NaturezaOperacao, it.CodFuncionarios, it.Funcionario, it.Cidade, it.CPFCNPJ, it.MensagemNota, it.MotivoCancelamento }).Select(g => new MV_MovimentacoesNotas {
                CodNotas = g.Key.CodNotas,
                CodEmpresas = g.Key.CodEmpresas,
                NumeroNota = g.Key.NumeroNota,
                CodClientes = g.Key.CodClientes,
                DataEmissao = g.Key.DataEmissao,
                Cliente = g.Key.Cliente,
                CodNaturezaOperacao = g.Key.CodNaturezaOperacao,
                NaturezaOperacao = g.Key.NaturezaOperacao,
                CodFuncionarios = g.Key.CodFuncionarios,
                Funcionario = g.Key.Funcionario,
                Cidade = g.Key.Cidade,
                CPFCNPJ = g.Key.CPFCNPJ,
                MensagemNota = g.Key.MensagemNota,
                MotivoCancelamento = g.Key.MotivoCancelamento,
                QuantidadeTotal = g.Sum(x => x.QuantidadeLiquida ?? 0),
                ValorTotal = g.Sum(x => x.ValorTotal)
            });
            // Sorting applies only when Analise is "N": Ordem "0" sorts by note number, "1" by
            // client, "2" by emission date. Any other value keeps GroupBy's order, which is the
            // order in which each note first appears among the items.
            if (filtros.Analise == "N") {
                if (filtros.Ordem == "0")
                    movimentacaoNotas = movimentacaoNotas.OrderBy(x => x.NumeroNota);
                if (filtros.Ordem == "1")
                    movimentacaoNotas = movimentacaoNotas.OrderBy(x => x.Cliente);
                if (filtros.Ordem == "2")
                    movimentacaoNotas = movimentacaoNotas.OrderBy(x => x.DataEmissao);
            }

            // The grouping and sorting are deferred until this ToList, which fixes the note list
            // for later use.
            listaMovimentacoesNotas = movimentacaoNotas.ToList();
        }
        #endregion

    }
}
