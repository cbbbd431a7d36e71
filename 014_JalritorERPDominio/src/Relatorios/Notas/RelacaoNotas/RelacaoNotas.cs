/*
 * Builds and renders a report of shipping invoice movements grouped by carrier, with per-carrier
 * detail, a grand total and a summary of the applied filters. Gerar is the entry point: it calls
 * GerarRelatorio, turns errors into RegraDeNegocioException and always unloads the AppDomain
 * created for rendering. GerarRelatorio first loads the rows and the filter descriptions into
 * fields, then builds the main report from them. While rendering, LocalReport_SubreportProcessing
 * reads the same fields, so the data must be loaded before GerarBytes runs.
 */
using Evvavex.Util;
using LinqKit;
using Microsoft.Reporting.WebForms;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Notas.RelacaoNotas.ModelView;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.Util.Report;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.Relatorios.Notas.RelacaoNotas
{
    [Serializable]
    public partial class RelacaoNotas
    {
        /// <summary>
        /// The class is Serializable, but the panel and the database context are excluded from
        /// serialization.
        /// </summary>
        [NonSerialized]
        private readonly UpdatePanel _upp;

        [NonSerialized]
        private DataBaseEntities _db = null;

        /// <summary>
        /// The fields below hold the current request's filters and loaded rows; GerarRelatorio
        /// fills them and the subreport handler reads them while the report renders.
        /// </summary>
        private FiltroRelacaoNotas filtros;
        private List<MV_MovimentoTransportador> listaMovimento;
        private List<MV_Transportador> listaTransportador;
        private List<Filtro> listFiltros;

        #region AppDomain CasPolicy
        /// <summary>
        /// Assigned by CarregaRelatorioAppDomain in GerarRelatorio and unloaded in Gerar's finally
        /// block.
        /// </summary>
        private AppDomain _casPolicyEnabledDomain = null;
        #endregion AppDomain CasPolicy

        /// <summary>
        /// Uses the given database context when one is passed; otherwise it creates its own.
        /// </summary>
        public RelacaoNotas(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

            _upp = upp;
        }

        public void Gerar(FiltroRelacaoNotas filtros)
        {
            try
            {
                // Business-rule errors, such as the empty-result message, keep their text. Any
                // other exception is converted into a RegraDeNegocioException whose message comes
                // from GerarReport.RetornaErro.
                GerarRelatorio(filtros);
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message);
            }
            catch (Exception e)
            {
                throw new RegraDeNegocioException(new GerarReport(null).RetornaErro(e));
            }
            finally
            {
                // Runs on success and on failure, so the rendering domain is released after each
                // call.
                AppDomain.Unload(_casPolicyEnabledDomain);
            }
        }

        private Impressao.ReportViewer GerarRelatorio(FiltroRelacaoNotas filtros)
        {
            #region Configurações Iniciais
            var reportViewer = new Impressao.ReportViewer().CarregaRelatorioAppDomain(out _casPolicyEnabledDomain);
            #endregion Configurações Iniciais

            this.filtros = filtros;

            // Throws before any rendering starts if no rows match, so the empty-result message
            // reaches the caller instead of an empty report.
            CarregaDadosRelatorio();

            var dataSource = new List<Util.Report.ReportDataSource>();
            var subreportDefinition = new List<Util.Report.SubreportDefinition>();
            reportViewer.ReportDefinition = Rec_RelacaoNotas.RelacaoNotasTransportador;
            dataSource.Add(new Impressao.ReportDataSource("MV_Transportador", listaTransportador));
            subreportDefinition.Add(new Impressao.SubreportDefinition("MovimentoTransportador", Rec_RelacaoNotas.RelacaoNotasMovimentoTransportador));
            // TotalGeral reuses the per-carrier movement definition; the subreport handler gives
            // it every loaded row instead of one carrier's rows.
            subreportDefinition.Add(new Impressao.SubreportDefinition("TotalGeral", Rec_RelacaoNotas.RelacaoNotasMovimentoTransportador));
            subreportDefinition.Add(new Impressao.SubreportDefinition("Filtro", Rec_Filtro.Filtro));

            reportViewer.ReportDataSource = dataSource;
            reportViewer.SubreportDefinition = subreportDefinition;

            #region configurações padrão
            reportViewer.SubreportProcessing = new SubreportProcessingEventHandler(LocalReport_SubreportProcessing);
            reportViewer.ModoImpressao = filtros.ModoImpressao;
            // Falls back to company 1 for the logo when the session user's company code is zero,
            // negative or not convertible to a positive number; for example, code 7 uses logo 7
            // and code 0 uses logo 1.
            reportViewer.CodEmpresaLogo = _db.SessionUser.CodEmpresa.Int() > 0 ? _db.SessionUser.CodEmpresa.Int() : 1;
            reportViewer.caminhoSistema = System.Web.HttpContext.Current.Server.MapPath("");
            // The rendered bytes are wrapped in a stream and handed to GerarReport, which opens
            // the result through the update panel using the viewer's MIME type and extension.
            var stream = new System.IO.MemoryStream(reportViewer.GerarBytes());
            new GerarReport(_upp).asAbrirReportAppDomain(reportViewer.mimeType, reportViewer.extension).Gerar(stream);
            #endregion configurações padrão

            return reportViewer;
        }

        private void CarregaDadosRelatorio()
        {
            CarregaFiltros();

            listaMovimento = MovimentoTransportador().ToList();
            if (listaMovimento.Count == 0)
                throw new RegraDeNegocioException("Não encontrado nenhum registro.");

            // The summary list is derived from the detail list, so both always describe the same
            // set of rows.
            listaTransportador = GeraTransportadores(listaMovimento);
        }

        private List<MV_Transportador> GeraTransportadores(List<MV_MovimentoTransportador> listaMomovimento)
        {
            // Groups on both code and description; a null carrier code becomes 0. Example: two
            // rows for carrier 5 with quantities 2 and 3 and freight 10 and 15 give one entry with
            // Quantidade 5 and ValorFrete 25.
            var MV_Transportador = listaMomovimento.GroupBy(tr => new { tr.CodTransportadores, tr.DescricaoTransportador }, tr => new { tr = tr }).Select(g => new MV_Transportador()
            {
                CodTransportadores = g.Key.CodTransportadores.GetValueOrDefault(),
                DescricaoTransportador = g.Key.DescricaoTransportador,
                Quantidade = g.Sum(x => x.tr.Quantidade),
                ValorFrete = g.Sum(x => x.tr.ValorFrete),
            });
            // The result is sorted by carrier code.
            return MV_Transportador.OrderBy(x => x.CodTransportadores).ToList();
        }

        #region Filtro
        /// <summary>
        /// Builds the human-readable list shown by the Filtro subreport; each entry corresponds to
        /// a condition that MontaFiltros applies to the query.
        /// </summary>
        private void CarregaFiltros()
        {
            listFiltros = new List<Filtro>();
            if (filtros.CodEmpresas != null && filtros.CodEmpresas.Count > 0)
                AdicionaFiltro("Empresa(s):", string.Join(",", filtros.Empresas));

            if (filtros.CodClientes != null && filtros.CodClientes.Count > 0)
                AdicionaFiltro("Cliente(s)/Fornecedor(es):", string.Join(",", filtros.Clientes));

            // The period entry is always added, even when both dates are null.
            AdicionaFiltroData("Período:", filtros.DataInicial.ToString().DateNull(), filtros.DataFinal.ToString().DateNull());

            if (filtros.CodVendedores > 0)
                AdicionaFiltro("Vendedor:", filtros.Vendedores);

            if (filtros.CodUsuarios > 0)
                AdicionaFiltro("Usuário:", filtros.Usuarios);

            if (filtros.CodTransportador > 0)
                AdicionaFiltro("Transportador:", filtros.Transportador);

            if (!string.IsNullOrEmpty(filtros.PlacaTransportador))
                AdicionaFiltro("Placa:", filtros.PlacaTransportador);

            if (filtros.NumeroNota > 0)
                AdicionaFiltro("Nota Fiscal:", filtros.NumeroNota.ToString());

            if (!string.IsNullOrEmpty(filtros.Serie))
                AdicionaFiltro("Série NF:", filtros.Serie);

            // Tipo 0 is shown as Entrada and 1 as Saída; any other value is shown as Todas.
            var tipo = "Todas";
            if (filtros.Tipo == 0)
                tipo = "Entrada";
            else if (filtros.Tipo == 1)
                tipo = "Saída";

            AdicionaFiltro("Tipo:", tipo);

            if (filtros.CodNaturezaOperacao != null && filtros.CodNaturezaOperacao.Count > 0)
                AdicionaFiltro("Natureza(s):", string.Join(",", filtros.NaturezaOperacao).ToString());
        }

        private void AdicionaFiltro(string filtroDescricao, string filtroValor)
        {
            listFiltros.Add(new Filtro(filtroDescricao, filtroValor));
        }

        private void AdicionaFiltroData(string filtroDescricao, DateTime? DataInicial, DateTime? DataFinal)
        {
            listFiltros.Add(new Filtro(filtroDescricao, DataInicial, DataFinal));
        }

        /// <summary>
        /// Combines conditions with AND, starting from an always-true predicate, so each block
        /// below can only narrow the result.
        /// </summary>
        private Expression<Func<MV_MovimentoTransportador, bool>> MontaFiltros()
        {
            var predicate = PredicateBuilder.True<MV_MovimentoTransportador>();
            var permissao = new Permissao(_db);

            // Only rows with Situacao "N" are ever included.
            predicate = predicate.And(x => x.Situacao == "N");

            if (filtros.CodEmpresas.Count > 0)
                predicate = predicate.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));
            else
            {
                // With no company selected, the query is limited to the companies the current
                // user's permissions allow.
                var empresas = permissao.QueryEmpresas();
                predicate = predicate.And(x => empresas.Contains(x.CodEmpresas));
            }
            if (filtros.CodClientes.Count > 0)
                predicate = predicate.And(x => filtros.CodClientes.Contains(x.CodClientes));

            if (filtros.DataInicial.HasValue)
                predicate = predicate.And(x => x.DataEmissao >= filtros.DataInicial);

            if (filtros.DataFinal.HasValue)
                predicate = predicate.And(x => x.DataEmissao <= filtros.DataFinal);

            if (filtros.CodVendedores > 0)
                predicate = predicate.And(x => x.CodVendedores == filtros.CodVendedores);
            else
            {
                // With no seller selected, employee permissions decide. Either only enabled
                // employees' records are kept, or blocked employees' records are removed. A null
                // seller code is compared as 0.
                var permissaoFuncionarios = new Permissao(_db).PermissaoFuncionarios();
                if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                    predicate = predicate.And(x => permissaoFuncionarios.QueryFuncionarios.Contains(x.CodVendedores ?? 0));
                else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                    predicate = predicate.And(x => !permissaoFuncionarios.QueryFuncionarios.Contains(x.CodVendedores ?? 0));
            }

            if (filtros.CodUsuarios > 0)
                predicate = predicate.And(x => x.CodUsuarios == filtros.CodUsuarios);

            if (filtros.CodTransportador > 0)
                predicate = predicate.And(x => x.CodTransportadores == filtros.CodTransportador);

            if (!string.IsNullOrEmpty(filtros.PlacaTransportador))
                predicate = predicate.And(x => x.Placa == filtros.PlacaTransportador);

            if (filtros.NumeroNota > 0)
                predicate = predicate.And(x => x.NumeroNota == filtros.NumeroNota);

            if (!string.IsNullOrEmpty(filtros.Serie))
                predicate = predicate.And(x => x.Serie == filtros.Serie);

            // Tipo 3 applies no type condition. Tipo 0 keeps rows whose Tipo is false, and any
            // other value keeps rows whose Tipo is true.
            if (filtros.Tipo != 3)
            {
                predicate = predicate.And(x => x.Tipo == (filtros.Tipo == 0 ? false : true));
            }

            if (filtros.CodNaturezaOperacao.Count > 0)
                predicate = predicate.And(x => filtros.CodNaturezaOperacao.Contains(x.CodNaturezaOperacao));
            else
            {
                // With no operation nature selected, natures blocked for the user are excluded,
                // but only when the permission query returns a value.
                var naturezas = permissao.QueryNaturezaOperacaoBloqueadas(false);
                if (naturezas != null)
                    predicate = predicate.And(x => naturezas.Contains(x.CodNaturezaOperacao) == false);
            }

            if (filtros.CodClientesEnderecosEntregaRetirada > 0)
                predicate = predicate.And(x => x.CodClientesEnderecosRetirada == filtros.CodClientesEnderecosEntregaRetirada || x.CodClientesEnderecosEntrega == filtros.CodClientesEnderecosEntregaRetirada);

            return predicate;
        }
        #endregion Filtro

        #region Subreport
        /// <summary>
        /// Called during rendering for each subreport instance, identified by the name registered
        /// in GerarRelatorio. Names not listed here get no data source.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", listFiltros));
            }
            else if (e.ReportPath == "MovimentoTransportador")
            {
                // Reads the first value of the carrier code parameter passed by the parent report
                // row.
                var CodTransportadores = e.Parameters["CodTransportadores"].Values[0].Int();
                // Matches with GetValueOrDefault, so rows with a null carrier code belong to the
                // carrier-0 group built in GeraTransportadores; detail rows are ordered by issue
                // date.
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_MovimentoTransportador", listaMovimento.Where(x => x.CodTransportadores.GetValueOrDefault() == CodTransportadores).OrderBy(x => x.DataEmissao).ToList()));
            }
            else if (e.ReportPath == "TotalGeral")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_MovimentoTransportador", listaMovimento.ToList()));
            }
        }

        #endregion Subreport
    }
}
