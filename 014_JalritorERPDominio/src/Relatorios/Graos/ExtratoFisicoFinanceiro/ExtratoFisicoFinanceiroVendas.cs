/*
 * Builds a landscape sales statement for grain that tracks quantity still to deliver, quantity
 * still to price and financial balance, for one company and one product over a date range, grouped
 * by client. Gerar checks the filters and then runs GerarRelatorio, which calls CarregarDados to
 * fill the shared fields and then renders the report to bytes. CarregarDados gathers contracts,
 * invoices, pricings and title settlements into _movimento and adds one prior-balance row per
 * client. It then sorts the rows by client, date and Ordenacao, computes running balances, joins
 * client names and computes overall totals. The fields are filled in this order and read by later
 * steps, so the calls must run in this sequence.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Web;
using System.Web.UI;
using Evvavex.Util;
using System.ComponentModel.DataAnnotations;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Web.UI.WebControls;
using Microsoft.Reporting.WebForms;
using Jalritor.Util.Report;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Notification;
using Jalritor.Util.UI.Mensagens;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using System.Data;


namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoFisicoFinanceiro
{
    [Serializable]
    public partial class ExtratoFisicoFinanceiroVendas
    {
        /// <summary>
        /// Filter object kept by Gerar; later steps read dates, clients, product and safra from it
        /// rather than from parameters.
        /// </summary>
        private FiltrosExtratoFisicoFinanceiro _filtrosRelatorio;
        private List<Filtro> _filtro;
        /// <summary>
        /// Date stamped on each client's "Saldo Anterior" row; set to the day before DataInicial so
        /// that row sorts ahead of every movement in the period.
        /// </summary>
        private DateTime _dataSaldoAnterior;
        /// <summary>
        /// Divisor used to turn unit price times quantity into a total value; never zero once
        /// CarregarDadosMovimento has run.
        /// </summary>
        private decimal _pesoSaco;
        private List<string> _safra;
        private int _codEmpresas;
        private int _codProdutos;
        private List<MV_ExtratoFisicoFinanceiroVendasMovimento> _extratoFisicoFinanceiroMovimento;
        private List<MV_Movimento> _movimento;
        /// <summary>
        /// Single-element list holding the overall opening and closing financial totals, passed to
        /// the report as its own data source.
        /// </summary>
        private List<MV_ExtratoFisicoFinanceiroMovimentoTotalizadores> totalizadoresSaldos;

        /// <summary>
        /// Not serialized, so after deserialization this context and the panel below are null until
        /// a constructor assigns them again.
        /// </summary>
        [NonSerialized]
        DataBaseEntities _db;
        [NonSerialized]
        private UpdatePanel _upp;
        /// <summary>
        /// AppDomain created while loading the report viewer; Gerar unloads it in its finally
        /// block.
        /// </summary>
        private AppDomain _casPolicyEnabledDomain = null;

        public ExtratoFisicoFinanceiroVendas(UpdatePanel upp, DataBaseEntities db = null)
        {
            // Uses the caller's context when given, so its queries share that context; otherwise
            // the object creates its own.
            if (db != null) { _db = db; } else { _db = new DataBaseEntities(); }
            _upp = upp;
            _filtro = new List<Filtro>();
        }

        /// <summary>
        /// Validation errors from VerificaFiltros escape before the try, so they reach the caller
        /// unchanged.
        /// </summary>
        public void Gerar(FiltrosExtratoFisicoFinanceiro filtros)
        {
            VerificaFiltros(filtros);
            _filtrosRelatorio = filtros;

            try
            {
                GerarRelatorio(filtros);
            }
            catch (global::Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                // Rethrows business-rule errors with the message only, so the caller can show it;
                // other details of the original exception are dropped.
                throw new global::Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException(e.Message);
            }
            catch (Exception e)
            {
                // Any other failure is shown as an error notification in the update panel and is
                // not rethrown, so the caller does not see it as an exception.
                new Notificator().asError().notification(new GerarReport().RetornaErro(e), this._upp);
            }
            finally
            {
                // Runs on success and on failure, so the report AppDomain is released in both
                // cases.
                if (_casPolicyEnabledDomain != null)
                    AppDomain.Unload(_casPolicyEnabledDomain);
            }
        }

        /// <summary>
        /// Each check throws a RegraDeNegocioException tied to the offending property, so the first
        /// missing or invalid filter stops generation.
        /// </summary>
        private void VerificaFiltros(FiltrosExtratoFisicoFinanceiro filtros)
        {
            if (string.IsNullOrEmpty(filtros.CodEmpresas))
                throw new RegraDeNegocioException("Empresa não informada.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoFisicoFinanceiro>(x => x.CodEmpresas), null, 0));

            // CodEmpresas arrives as a comma-separated string; for example "1,2" splits into two
            // items and is rejected, while "1" passes.
            if (filtros.CodEmpresas.Split(',').Length > 1)
                throw new RegraDeNegocioException("Somente uma empresa é permitida.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoFisicoFinanceiro>(x => x.CodEmpresas), null, 0));

            if (filtros.CodProdutos == 0)
                throw new RegraDeNegocioException("Produto não informado.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoFisicoFinanceiro>(x => x.CodProdutos), null, 0));

            if (!filtros.DataInicial.HasValue)
                throw new RegraDeNegocioException("Data Inicial não informada.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoFisicoFinanceiro>(x => x.DataInicial), null, 0));

            if (!filtros.DataFinal.HasValue)
                throw new RegraDeNegocioException("Data Final não informada.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoFisicoFinanceiro>(x => x.DataFinal), null, 0));
        }

        /// <summary>
        /// CarregarDados must finish first, because the data sources and the MostraTotalizador
        /// parameter read the fields it fills.
        /// </summary>
        private void GerarRelatorio(FiltrosExtratoFisicoFinanceiro filtros)
        {
            CarregarDados();

            // The viewer is created inside a separate AppDomain and that domain is stored in the
            // field so Gerar can unload it later.
            global::Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer report = new global::Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer().CarregaRelatorioAppDomain(out this._casPolicyEnabledDomain);
            report.ReportDefinition = Rec_ExtratoFisicoFinanceiro.RL_GraosExtratoFisicoFinanceiroVendas;
            List<global::Jalritor.Util.Report.ReportDataSource> dataSources = new List<global::Jalritor.Util.Report.ReportDataSource>();
            List<global::Jalritor.Util.Report.SubreportDefinition> subreportDefinitions = new List<global::Jalritor.Util.Report.SubreportDefinition>();
            Dictionary<string, string> parameters = new Dictionary<string, string>();

            // The data source names given here must match the dataset names defined in the report
            // definition.
            dataSources.Add((global::Jalritor.Util.Report.ReportDataSource)new global::Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource("MV_ExtratoFisicoFinanceiroVendasMovimento", _extratoFisicoFinanceiroMovimento));
            dataSources.Add((global::Jalritor.Util.Report.ReportDataSource)new global::Jalritor.ERP.Dominio.Relatorios.Impressao.ReportDataSource("MV_ExtratoFisicoFinanceiroMovimentoTotalizadores", totalizadoresSaldos));
            // "N" hides the totalizer section when every row belongs to a single client, and "S"
            // shows it otherwise; this matches the condition in CalcularTotalizadores.
            parameters.Add("MostraTotalizador", (_movimento.Select(x => x.CodClientes).Distinct().Count() == 1 ? "N" : "S"));

            report.ReportDataSource = dataSources;
            report.SubreportDefinition = subreportDefinitions;
            report.ReportParameter = parameters;
            // The filter subreport gets its data through this handler at render time.
            report.SubreportProcessing = new SubreportProcessingEventHandler(LocalReport_SubreportProcessing);
            report.CodEmpresaLogo = filtros.CodEmpresas.ToInt();
            // Needs a live HTTP request, because HttpContext.Current is used here.
            report.caminhoSistema = HttpContext.Current.Server.MapPath("");
            report.ModoImpressao = filtros.ModoImpressao;
            report.OrientacaoImpressao = OrientacaoImpressao.Paisagem;

            // The whole report is rendered into memory and then sent to the panel to open using
            // the viewer's MIME type and extension.
            MemoryStream ms = new MemoryStream(report.GerarBytes());
            new GerarReport(this._upp)
                .asAbrirReportAppDomain(report.mimeType, report.extension)
                .Gerar(ms);
        }

        /// <summary>
        /// Order matters: the movements must exist before the prior-balance rows are added, and the
        /// running balances must be computed before the rows are projected and totaled.
        /// </summary>
        private void CarregarDados()
        {
            // Separate context used only for the client lookup below; every other query goes
            // through _db.
            DataBaseEntities _erp = new DataBaseEntities();
            AdicionarFiltros();
            CarregarDadosMovimento();

            // Clients are taken from the movements actually found in the period.
            var clientes = _movimento.Select(x => x.CodClientes).Distinct().ToList();
            // When the period has no movements but clients were filtered, those clients are used
            // so they still get a prior-balance row.
            if (clientes.Count == 0 && _filtrosRelatorio.CodClientes?.Count > 0)
                clientes = _filtrosRelatorio.CodClientes;
            CarregarSaldoAnterior(clientes);
            // Runs after CarregarSaldoAnterior has re-sorted _movimento, so each client's
            // prior-balance row comes first in that client's running balance.
            AjustarSaldosMovimento(_movimento);

            // Loads code, CNPJ and description only for the clients involved.
            var cI = _erp.TAB_Clientes.Where(cli => clientes.Contains(cli.Cod)).Select(cli => new { Cod = cli.Cod, CNPJ = cli.CNPJ, DescricaoCNPJ = cli.Descricao }).ToList();
            // Inner join: a movement whose client is not found in TAB_Clientes is left out of the
            // report.
            _extratoFisicoFinanceiroMovimento = _movimento
                .Join(cI, lst => lst.CodClientes, cli => cli.Cod, (lst, cli) => new { lst, cli })
                .OrderBy(a => a.lst.CodClientes)
                .ThenBy(a => a.lst.Data)
                .ThenBy(a=>a.lst.Ordenacao)
                .ThenBy(a=>a.lst.OrdenacaoContratos)
                .Select(a => new MV_ExtratoFisicoFinanceiroVendasMovimento
                {
                    CodClientes = a.lst.CodClientes,
                    Clientes = a.cli.DescricaoCNPJ,
                    CNPJ = a.cli.CNPJ,
                    Data = a.lst.Data,
                    NumeroDocumento = a.lst.Documento,
                    CodNaturezaOperacao = a.lst.CodNaturezaOperacao,
                    HistoricoOperacao = a.lst.Historico,
                    DataVencimento = a.lst.DataVencimento,
                    Quantidade = a.lst.Quantidade,
                    ValorUnitario = a.lst.ValorUnitario,
                    ValorTotal = a.lst.ValorTotal,
                    SaldoEntregar = a.lst.SaldoEntregar,
                    SaldoFixar = a.lst.SaldoFixar,
                    SaldoFinanceiro = a.lst.SaldoFinanceiro
                }).ToList();
            // Reads the joined list, so it must run after the projection above.
            CalcularTotalizadores();
        }

        /// <summary>
        /// Fills the scalar fields used inside the queries and then merges every movement source
        /// into one list sorted by client, date and Ordenacao.
        /// </summary>
        private void CarregarDadosMovimento()
        {
            _codEmpresas = _filtrosRelatorio.CodEmpresas.ToInt();
            _codProdutos = _filtrosRelatorio.CodProdutos;
            // Round trip through text to get a non-null DateTime; for example a start date of the
            // 10th gives a prior-balance date of the 9th.
            _dataSaldoAnterior = _filtrosRelatorio.DataInicial.ToString().ToDate();
            _dataSaldoAnterior = _dataSaldoAnterior.AddDays(-1);
            _pesoSaco = _db.TAB_Produtos.Find(_filtrosRelatorio.CodProdutos).PesoSaco.ToInt();
            // Guards the division in CarregarContratos when the product has no bag weight, so
            // ValorTotal is then simply price times quantity.
            if (_pesoSaco == 0) _pesoSaco = 1;
            // An empty list turns the safra filter off in CarregarContratos.
            _safra = _filtrosRelatorio.Safra.ConvertAll<string>(x => x.ToString());

            var contratos = CarregarContratos();
            var vendas = CarregarNotasContratosVendas();
            var fixacoes = CarregarNotasContratosFixacao();
            // The contract, sale invoice and pricing sets are combined, then title settlements are
            // appended.
            var mvContrato = contratos.Concat(vendas).Concat(fixacoes).ToList();

            var mvTitulo = CarregarBaixaTitulos().ToList();

            _movimento = mvContrato.Concat(mvTitulo).ToList();
            _movimento = _movimento.OrderBy(x => x.CodClientes).ThenBy(x => x.Data).ThenBy(x=>x.Ordenacao).ToList();
        }

        /// <summary>
        /// Returns a deferred query, so the client filter below is added to the same query before
        /// it runs.
        /// </summary>
        private IQueryable<MV_Movimento> CarregarContratos()
        {
            // Example: ValorUnitario 120, Quantidade 6000 and _pesoSaco 60 give ValorTotal 12000.
            // All four flags are false, so only the "Contrato" branch in AjustarSaldosMovimento
            // touches these rows.
            var vendas = _db.TAB_ContratosGraos.
                Join(_db.TAB_NaturezaOperacao, ctr => ctr.CodNaturezaOperacao, nat => nat.Cod, (ctr, nat) => new { ctr, nat }).
                Where(h1 => h1.ctr.Data >= _filtrosRelatorio.DataInicial &&
                            h1.ctr.Data <= _filtrosRelatorio.DataFinal &&
                            h1.ctr.CodEmpresas == this._codEmpresas &&
                            h1.ctr.CodProdutos == this._codProdutos &&
                            (_safra.Count > 0 ? _safra.Contains(h1.ctr.Safra) : true))
                .Select(h1 => new MV_Movimento()
                {
                    CodClientes = (int)h1.ctr.CodClientes,
                    Data = h1.ctr.Data,
                    Documento = h1.ctr.Numero,
                    DataVencimento = h1.ctr.DataVencimento,
                    Historico = h1.nat.Descricao,
                    TipoMovimento = "Contrato",
                    CodNaturezaOperacao = (int)h1.ctr.CodNaturezaOperacao,
                    Quantidade = (decimal)h1.ctr.Quantidade,
                    Entrega = false,
                    Fixar = false,
                    Fixacao = false,
                    Devolucao = false,
                    ValorUnitario = (decimal)h1.ctr.ValorUnitario,
                    Safra = h1.ctr.Safra,
                    ValorTotal = (decimal)((h1.ctr.ValorUnitario * h1.ctr.Quantidade) / this._pesoSaco),
                    ValorFinanceiro = (decimal)0,
                    Ordenacao=Ordenacao.Contrato,
                });

            // Client filtering is optional; a null or empty list keeps every client.
            if (_filtrosRelatorio.CodClientes?.Count > 0)
                vendas = vendas.Where(x => _filtrosRelatorio.CodClientes.Contains(x.CodClientes));

            return vendas;
        }

        /// <summary>
        /// Combines the deliver, price and financial prior balances and reduces them to one row per
        /// client.
        /// </summary>
        private void CarregarSaldoAnterior(List<int> clientes)
        {
            var contratosEntregar = CarregarSaldoAnteriorContratosEntregar(clientes);
            var contratosFixar = CarregarSaldoAnteriorContratosFixar(clientes);
            var contratos = contratosEntregar.Concat(contratosFixar).ToList();

            var titulosFinanceiro = CarregarSaldoAnteriorFinanceiro(clientes);
            contratos = contratos.Concat(titulosFinanceiro).ToList();

            // Each client in the list gets exactly one prior-balance row, even when none of its
            // prior balances are positive, in which case all three values stay 0.
            foreach (int codCliente in clientes)
            {
                var saldoCliente = CarregarSaldoAnteriorCliente(contratos, codCliente);
                _movimento.Add(saldoCliente);
            }

            // Re-sorts the list, because the new rows were appended at the end.
            _movimento = _movimento.OrderBy(x => x.CodClientes).ThenBy(x => x.Data).ThenBy(x=>x.Ordenacao).ToList();
        }

        /// <summary>
        /// Starts from an empty movement and fills each balance from matching rows that are
        /// positive; when several positive rows exist for the same balance, the last one in the
        /// list sets the value.
        /// </summary>
        private MV_Movimento CarregarSaldoAnteriorCliente(List<MV_Movimento> saldoAnterior, int codCliente)
        {
            var movimento = new MV_Movimento();
            // ToList never returns null, so an unknown client yields an empty list and a row with
            // zero balances.
            var saldoCliente = saldoAnterior.Where(x => x.CodClientes == codCliente).ToList();
            if (saldoCliente != null)
            {
                foreach (var saldo in saldoCliente)
                {
                    if (saldo.SaldoEntregar > 0)
                        movimento.SaldoEntregar = (saldo.SaldoEntregar);
                    if (saldo.SaldoFixar > 0)
                        movimento.SaldoFixar = (saldo.SaldoFixar);
                    if (saldo.SaldoFinanceiro > 0)
                        movimento.SaldoFinanceiro = (saldo.SaldoFinanceiro);
                }
            }
            // The Historico text and the TipoMovimento are both matched elsewhere, in
            // CalcularTotalizadores and in AjustarSaldosMovimento.
            movimento.Historico = "Saldo Anterior";
            movimento.TipoMovimento = "SaldoAnterior";
            movimento.Data = _dataSaldoAnterior;
            movimento.CodClientes = codCliente;

            return movimento;
        }

        /// <summary>
        /// Computes running balances in list order and writes them back into each row, so the list
        /// must already be grouped by client and sorted by date.
        /// </summary>
        private void AjustarSaldosMovimento(List<MV_Movimento> movimento)
        {
            decimal SaldoEntregar = 0;
            decimal SaldoFixar = 0;
            decimal SaldoFinanceiro = 0;
            var codCliente = 0;
            foreach (var item in movimento)
            {
                // All three balances reset when the client changes, so one client's totals never
                // carry into the next.
                if (codCliente != item.CodClientes)
                {
                    SaldoEntregar = 0;
                    SaldoFixar = 0;
                    SaldoFinanceiro = 0;
                }
                // Example for one client: a prior balance of 100 to deliver, then a contract for
                // 50, gives 150; a delivery of 30 then gives 120.
                if (item.TipoMovimento == "SaldoAnterior")
                {
                    SaldoEntregar += item.SaldoEntregar;
                    SaldoFixar += item.SaldoFixar;
                    SaldoFinanceiro += item.SaldoFinanceiro;
                }
                else if (item.TipoMovimento == "Contrato")
                {
                    SaldoEntregar += item.Quantidade;
                }
                else if (item.TipoMovimento == "BaixaTitulo")
                {
                    SaldoFinanceiro -= item.ValorFinanceiro;
                }

                // A delivery lowers the quantity to deliver and raises the financial balance, and
                // a return reverses both.
                if (item.Entrega)
                {
                    if (item.Devolucao)
                    {
                        SaldoEntregar += item.Quantidade;
                        SaldoFinanceiro -= item.ValorFinanceiro;
                    }
                    else
                    {
                        SaldoEntregar -= item.Quantidade;
                        SaldoFinanceiro += item.ValorFinanceiro;
                    }
                }
                // Moves quantity from to-deliver into to-price and adds the value; a return undoes
                // each of these.
                if (item.Fixar)
                {
                    if (item.Devolucao)
                    {
                        SaldoFinanceiro -= item.ValorFinanceiro;
                        SaldoEntregar += item.Quantidade;
                        SaldoFixar -= item.Quantidade;
                    }
                    else
                    {
                        SaldoFinanceiro += item.ValorFinanceiro;
                        SaldoEntregar -= item.Quantidade;
                        SaldoFixar += item.Quantidade;
                    }
                }
                // Pricing lowers the quantity still to price and adds its value to the financial
                // balance.
                if (item.Fixacao)
                {
                    SaldoFixar -= item.Quantidade;
                    SaldoFinanceiro += item.ValorFinanceiro;
                }

                // Every row keeps the balance as it stands after itself, which is what the report
                // prints per line.
                item.SaldoEntregar = SaldoEntregar;
                item.SaldoFixar = SaldoFixar;
                item.SaldoFinanceiro = SaldoFinanceiro;
                codCliente = item.CodClientes;
            }

            _movimento = movimento;
        }

        /// <summary>
        /// Builds the label and value pairs shown in the filter subreport; optional filters are
        /// added only when they were given.
        /// </summary>
        private void AdicionarFiltros()
        {
            _filtro.Add(new Filtro("Empresa:", _filtrosRelatorio.Empresa));

            if (_filtrosRelatorio.CodClientes.Count > 0)
                _filtro.Add(new Filtro("Cliente:", string.Join(",", _filtrosRelatorio.CodClientes)));

            if (!string.IsNullOrEmpty(_filtrosRelatorio.Inscricao))
                _filtro.Add(new Filtro("IE:", _filtrosRelatorio.Inscricao));

            _filtro.Add(new Filtro("Produto:", _filtrosRelatorio.Produto));
            _filtro.Add(new Filtro("Período:", string.Format("{0} a {1}", Evvavex.Util.FormatHelper.Data(_filtrosRelatorio.DataInicial), Evvavex.Util.FormatHelper.Data(_filtrosRelatorio.DataFinal))));

            if (_filtrosRelatorio.Safra.Count.ToInt() > 0)
                _filtro.Add(new Filtro("Safra:", string.Join(",", _filtrosRelatorio.Safra)));
        }

        /// <summary>
        /// Provides data only to the subreport whose path is "Filtro"; any other subreport gets no
        /// data from this handler.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", _filtro));
            }
        }

        /// <summary>
        /// When there is exactly one client, both totals stay 0 and the report hides them.
        /// </summary>
        private void CalcularTotalizadores()
        {

            MV_ExtratoFisicoFinanceiroMovimentoTotalizadores totalizadoSaldo = new MV_ExtratoFisicoFinanceiroMovimentoTotalizadores();
            totalizadoSaldo.SaldoFinanceiroInicialGeral = 0;
            totalizadoSaldo.SaldoFinanceiroFinalGeral = 0;

            totalizadoresSaldos = new List<MV_ExtratoFisicoFinanceiroMovimentoTotalizadores>();

            totalizadoresSaldos.Add(totalizadoSaldo);
            // Also true when there are no rows, in which case the loop does nothing and the totals
            // stay 0.
            if (_movimento.Select(x => x.CodClientes).Distinct().Count() != 1)
            {
                int codclientes = 0;
                decimal saldoFinanceiro = 0;

                // Walks the joined list in client order, remembering each row's running financial
                // balance so a client's last balance can be added when the client changes.
                foreach (MV_ExtratoFisicoFinanceiroVendasMovimento item in _extratoFisicoFinanceiroMovimento.ToList())
                {
                    // On a change of client the previous client's last balance is added; on the
                    // first row it adds the starting 0.
                    if (codclientes != (int)item.CodClientes)
                    {
                        totalizadoresSaldos.FirstOrDefault().SaldoFinanceiroFinalGeral += saldoFinanceiro;
                    }
                    // Prior-balance rows add their financial balance to the opening total; for
                    // example clients with 200 and 300 give 500.
                    if (item.HistoricoOperacao == "Saldo Anterior")
                    {
                        totalizadoresSaldos.FirstOrDefault().SaldoFinanceiroInicialGeral += item.SaldoFinanceiro;
                    }
                    codclientes = (int)item.CodClientes;
                    saldoFinanceiro = item.SaldoFinanceiro;

                }
                // Adds the last client's closing balance, which no later client change would
                // otherwise add.
                totalizadoresSaldos.FirstOrDefault().SaldoFinanceiroFinalGeral += saldoFinanceiro;
            }
        }

        private class SaldoAnteriorFixar
        {
            public int CodClientes { get; set; }
            public int CodContratosGraos { get; set; }
            public decimal? QuantidadeFixar { get; set; }
            public decimal? QuantidadeDevolucao { get; set; }
        }
    }
}
