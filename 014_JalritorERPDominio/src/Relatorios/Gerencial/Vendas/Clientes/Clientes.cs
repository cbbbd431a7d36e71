/*
 * Turns raw sales rows into a per-customer sales panel and, on request, into a printed report.
 * CarregaDados runs the SQL that Vendas builds from the filters, collapses the rows into panel
 * entries, spreads each entry's net sales over the periods Vendas derives from the grouping, then
 * computes total, margin, markup and share and sorts the entries. In print mode it also flattens
 * the entries into one row per entry and period in _clientesPeriodos. GerarImpressao stores the
 * filters and calls GerarRelatorio, which reruns CarregaDados in print mode, configures and sizes
 * a report viewer and renders it into the UpdatePanel; the viewer's filter subreport is fed from
 * listFiltros through LocalReport_SubreportProcessing.
 */
using System.Linq;
using System.Collections.Generic;
using System.Web.UI;
using Microsoft.Reporting.WebForms;
using Telerik.Web.UI;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Clientes
{
    /// <summary>
    /// Keeps the filters, print rows and filter list of its last call in fields, so GerarRelatorio
    /// and the subreport callback read what the preceding steps stored.
    /// </summary>
    public class Clientes
    {
        /// <summary>
        /// Database context shared with the Vendas helper and with Permissao when the logo company
        /// falls back.
        /// </summary>
        DataBaseEntities _db = null;
        Vendas vendas;
        private UpdatePanel _upp = null;
        /// <summary>
        /// Filters of the current call; set by both GerarImpressao and CarregaDados and read by
        /// GerarRelatorio and RealizaOrdenacaoDados.
        /// </summary>
        private MV_FiltrosConsultas _filtrosConsultas;
        /// <summary>
        /// Print rows, one per panel entry and period; recreated empty on every CarregaDados call,
        /// filled only in print mode, then bound as the report's MV_DadosImpressao data source.
        /// </summary>
        private List<ModelView.MV_DadosImpressao> _clientesPeriodos;
        /// <summary>
        /// Filter descriptions for the Filtro subreport; assigned in GerarRelatorio before the
        /// viewer is rendered, which is when the subreport callback reads them.
        /// </summary>
        private List<Filtro> listFiltros;

        /// <summary>
        /// A context passed in is reused, otherwise a new one is created; the UpdatePanel is the
        /// target the report viewer renders into.
        /// </summary>
        public Clientes(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
            
            // Vendas receives the same context, so the SQL it runs and the permission query in
            // GerarRelatorio use one context.
            vendas = new Vendas(_db);
            _upp = upp;
        }

        /// <summary>
        /// Entry point for printing: stores the filters, builds the viewer and renders it; a
        /// RegraDeNegocioException from the data load is not caught here and reaches the caller
        /// before anything is rendered.
        /// </summary>
        public void GerarImpressao(MV_FiltrosConsultas filtros)
        {
            _filtrosConsultas = filtros;
                       
            GerarRelatorio().Gerar(_upp);            
        }

        /// <summary>
        /// Loads data in print mode, then configures the viewer: main report definition, print
        /// rows, logo company, filter subreport, parameters and a page width that grows with the
        /// number of columns.
        /// </summary>
        private Impressao.ReportViewer GerarRelatorio()
        {
            // Print mode makes CarregaDados sort by the grid's chosen column and fill
            // _clientesPeriodos, which the emptiness check and the data source below depend on.
            CarregaDados(_filtrosConsultas, true);

            // Without print rows (no entries from the query, or no periods) the report is refused
            // with a business-rule message instead of rendering an empty page.
            if (_clientesPeriodos.Count() == 0)
                throw new RegraDeNegocioException("Nenhum dado foi encontrado para gerar a impressão.");

            listFiltros = vendas.RetornaFiltrosImpressao();
            // The logo comes from the first code of the comma-separated company list; for example
            // "3,7" selects company 3.
            int codEmpresaLogo = _filtrosConsultas.CodEmpresas.Split(',').FirstOrDefault().Int();
            bool mostrarMargem = true;
            // When that first code yields 0 the logo falls back to the first company returned by
            // the permission query.
            if (codEmpresaLogo == 0)
                codEmpresaLogo = new Permissao(_db).QueryEmpresas().FirstOrDefault();
            
            // Margin is printed only when the user's permissions allow seeing cost and the product
            // analysis is by value; either condition failing hides it.
            if (!_db.UsuarioPermissoes.MostraCusto.Bool() || _filtrosConsultas.AnaliseProdutos != Enumerados.AnaliseProdutos.Valor)
                mostrarMargem = false;

            Impressao.ReportViewer repViewer = new Impressao.ReportViewer();

            repViewer.ReportDefinition = Rec_Clientes.Clientes;
            repViewer.ReportDataSource.Add(new Impressao.ReportDataSource("MV_DadosImpressao", _clientesPeriodos));
            repViewer.CodEmpresaLogo = codEmpresaLogo;
            // The subreport name "Filtro" must match the ReportPath checked in
            // LocalReport_SubreportProcessing, otherwise the subreport gets no data source.
            repViewer.SubreportDefinition.Add(new SubreportDefinition("Filtro", Rec_Filtro.Filtro));
            repViewer.SubreportProcessing = new SubreportProcessingEventHandler(LocalReport_SubreportProcessing);
            // Report parameters are passed as strings, so the booleans are sent through ToString.
            repViewer.ReportParameter.Add("MostrarMargem", mostrarMargem.ToString());
            repViewer.ReportParameter.Add("MostrarTelefoneCliente", _filtrosConsultas.MostrarTelefoneCliente.ToString());
            repViewer.ModoImpressao = _filtrosConsultas.ModoImpressao;
            // Base width of 21, widened for the optional phone column and for each extra period; 3
            // periods with phone and margin give 21 + 2.5 + 2 * 2.3 = 28.1.
            repViewer.Width = 21;

            if (_filtrosConsultas.MostrarTelefoneCliente)
            {
                repViewer.Width = repViewer.Width + 2.5m;
            }

            // Periods are counted from the print rows, so this equals the number of periods each
            // entry was expanded into.
            int qtdPeriodos = _clientesPeriodos.Select(x => x.Periodo).Distinct().Count();
            if (qtdPeriodos > 1)
            {
                repViewer.Width = repViewer.Width + ((qtdPeriodos - 1) * 2.3).Decimal();
                // Hiding the margin narrows the page by 2.1 only inside this branch, so a
                // single-period report keeps its width; 3 periods, no phone, no margin give 21 +
                // 4.6 - 2.1 = 23.5.
                if (!mostrarMargem)
                    repViewer.Width = repViewer.Width - 2.1.Decimal();
            }
            return repViewer;
        }
        
        /// <summary>
        /// Builds the panel returned to the grid and, when geraDadosImpressao is true, also the
        /// print rows in _clientesPeriodos; without print mode only the panel is built and the
        /// simpler default sort is used.
        /// </summary>
        public MV_PainelVendas CarregaDados(MV_FiltrosConsultas filtros, bool geraDadosImpressao = false)
        {
            _filtrosConsultas = filtros;

            // Reset on every call so rows from an earlier load never carry into the next report.
            _clientesPeriodos = new List<ModelView.MV_DadosImpressao>();            
            string sqlVenda = string.Empty;
            List<int> periodos = new List<int>();
            List<ModelView.MV_ConsultaDados> consultaBanco = new List<ModelView.MV_ConsultaDados>();
            MV_PainelVendas painelVendas = new MV_PainelVendas();
            // One row per entry and period, collected while the totals are computed and joined to
            // the sorted entries at the end for printing.
            List<ModelView.MV_DadosImpressao> vendasPeriodos = new List<ModelView.MV_DadosImpressao>();
            // Only totalValorTotal gets an initializer here; the other accumulators are assigned
            // at the start of each entry's iteration before being read.
            decimal totalCustoTotal, totalTotalCMV, totalTotalPISTotCofins, totalTotalProdutos, totalValorLiquido, totalValorDevolucao, totalValorTotal = 0;
            int mes, ano = 0;

            // Both dates are required; an empty one throws before any SQL is built.
            if (string.IsNullOrEmpty(filtros.DataInicial) || string.IsNullOrEmpty(filtros.DataFinal))
                throw new RegraDeNegocioException("Período não informado.").asError();

            // Vendas turns the filters into SQL text that is executed raw below; the result rows
            // are then grouped into panel entries by code, parent, type, description, last sale
            // date and economic group, taking CodClientes and Telefone from each group's first
            // row.
            sqlVenda = vendas.RetornaSQLVenda(_filtrosConsultas);

            // Carrega informações de venda a partir da data informada.
            List<ModelView.MV_ConsultaDados> sqlClientesDadosVenda = _db.Database.SqlQuery<ModelView.MV_ConsultaDados>(sqlVenda).ToList();

            // Cliente e Cliente Serializado
            painelVendas.DadosPainel = sqlClientesDadosVenda.GroupBy(cli => new { cli.Cod, cli.CodPai, cli.Tipo, cli.Descricao, cli.DataUltimaVenda, cli.GrupoEconomico })
                                                            .Select(g => new MV_DadosPainel()
                                                            {
                                                                Cod = g.Key.Cod,
                                                                Tipo = g.Key.Tipo,
                                                                Descricao = g.Key.Descricao,
                                                                CodPai = g.Key.CodPai,
                                                                DataUltimaVenda = g.Key.DataUltimaVenda,
                                                                GrupoEconomico = g.Key.GrupoEconomico > 0,
                                                                CodClientes = g.Select(x => x.CodClientes).FirstOrDefault(),
                                                                Telefone = g.Select(x => x.Telefone).FirstOrDefault()
                                                            }).ToList();

            // Carrega os períodos de acordo com o agrupamento escolhido.
            periodos = vendas.MontaPeriodos(new MV_FiltrosPeriodo() 
                                            { 
                                                Agrupamento = filtros.Agrupamento, 
                                                DataInicial = filtros.DataInicial.Date(), 
                                                DataFinal = filtros.DataFinal.Date(),
                                                AnoComparacao = filtros.AnoComparacao
                                            });

            // Each entry is processed on its own: accumulators reset, description indented for the
            // grid level, sales summed per period, then total, margin and markup set.
            foreach (MV_DadosPainel item in painelVendas.DadosPainel)
            {
                totalValorLiquido = 0;
                totalValorDevolucao = 0;
                totalTotalCMV = 0;
                totalTotalPISTotCofins = 0;
                totalTotalProdutos = 0;
                totalCustoTotal = 0;
                totalValorTotal = 0;

                // Indentation by grid level: economic groups stay as they are, clients get two
                // non-breaking spaces and products four, written as HTML entities into the
                // description.
                switch ((Enumerados.NivelGrid)filtros.NivelGrid.Int())
                {
                    case Enumerados.NivelGrid.GrupoEconomico:
                        break;
                    case Enumerados.NivelGrid.Clientes:
                        item.Descricao = "&nbsp;&nbsp;" + item.Descricao;
                        break;
                    case Enumerados.NivelGrid.Produtos:
                        item.Descricao = "&nbsp;&nbsp;&nbsp;&nbsp;" + item.Descricao;
                        break;
                }

                // periodos holds years for annual grouping and year-month numbers for the monthly
                // groupings, as the parsing below shows; the index i also tells PopulaValorPeriodo
                // which period position of the entry receives the value.
                for (int i = 0; i < periodos.Count; i++)
                {
                    decimal valorItemPeriodo = 0;

                    //Todos os itens que forem do mesmo Cliente e estiverem dentro do mesmo período(i), serão somados e atribuídos para suas variaveis acumuladoras (totalValorLiquido, totalValorDevolucao, etc...)
                    switch (filtros.Agrupamento)
                    {
                        case Enumerados.Agrupamento.Anual:
                            // Annual: rows of this entry whose year equals the period value.
                            consultaBanco = sqlClientesDadosVenda.Where(x => x.Cod == item.Cod && x.Ano == periodos[i]).ToList();
                            break;
                        case Enumerados.Agrupamento.Mensal:
                        case Enumerados.Agrupamento.ComparativoMensal:
                            // The period number is split as text: the first four characters are
                            // the year, the rest the month, so 202403 gives ano 2024 and mes 3.
                            ano = periodos[i].ToString().Substring(0, 4).Int();
                            mes = periodos[i].ToString().Remove(0, 4).Int();

                            consultaBanco = sqlClientesDadosVenda.Where(x => x.Cod == item.Cod && x.Mes == mes && x.Ano == ano).ToList();
                            break;
                    }

                    // Periods without matching rows skip the accumulation and leave
                    // valorItemPeriodo at 0, but a print row is still added below.
                    if (consultaBanco.Count > 0)
                    {
                        valorItemPeriodo = consultaBanco.Sum(x => x.ValorLiquido);

                        // The unrounded net value of the period goes to the entry's period
                        // position and into the running Total.
                        vendas.PopulaValorPeriodo(item, i, valorItemPeriodo);
                        totalValorTotal += valorItemPeriodo;

                        //---------- ACUMULANDO VALORES

                        totalValorLiquido += (consultaBanco.Sum(x => x.ValorLiquido)).Round();
                        // Each field's per-period sum is rounded before being accumulated, so
                        // these totals are sums of rounded values, unlike totalValorTotal.
                        totalValorDevolucao += (consultaBanco.Sum(x => x.ValorDevolucao)).Round();
                        totalTotalCMV += (consultaBanco.Sum(x => x.TotalCustoMedio)).Round();
                        // This accumulator sums TotalCustoMedioLiquido, and the next two sum
                        // TotalCustoMedioDevolucao and ValorTotalImpostos; the margin and markup
                        // formulas below work on these sums.
                        totalTotalPISTotCofins += (consultaBanco.Sum(x => x.TotalCustoMedioLiquido)).Round();
                        totalTotalProdutos += (consultaBanco.Sum(x => x.TotalCustoMedioDevolucao)).Round();
                        totalCustoTotal += (consultaBanco.Sum(x => x.ValorTotalImpostos)).Round();
                    }

                    // Every entry gets a print row for every period, keyed by CodClientes, so the
                    // report has a value for each period column even where no sale exists.
                    vendasPeriodos.Add(new ModelView.MV_DadosImpressao()
                    {
                        Cod = item.CodClientes,
                        Telefone = item.Telefone,
                        DataUltimaVenda = item.DataUltimaVendaFormatada,
                        Periodo = vendas.RetornaPeriodo(_filtrosConsultas.Agrupamento, periodos[i], true),
                        ValorPeriodo = valorItemPeriodo
                    });
                }

                // Total is the sum of unrounded period values; it drives the share percentage and
                // the default sort.
                item.Total = totalValorTotal;

                // Margin in percent: 100 minus the share of net value taken by the
                // TotalCustoMedioLiquido and ValorTotalImpostos sums; net 1000 with 300 and 100
                // gives 100 - 400 / 1000 * 100 = 60. A net value of zero or below yields 0 instead
                // of dividing.
                if (totalValorLiquido > 0)
                    item.Margem = ((100 - (totalTotalPISTotCofins + totalCustoTotal) / totalValorLiquido * 100)).Round(2);
                else
                    item.Margem = 0;

                // Markup over the cost base TotalCustoMedio minus TotalCustoMedioDevolucao: net
                // 1000, cost 600 and returns 100 give base 500 and (1000 - 500) / 500 * 100 = 100.
                // A zero base skips the division and reports 100.
                if ((totalTotalCMV - totalTotalProdutos) != 0)
                    item.MRK = ((totalValorLiquido - (totalTotalCMV - totalTotalProdutos)) / (totalTotalCMV - totalTotalProdutos) * 100).Round(2);
                else
                    item.MRK = 100;

            }

            // The same NivelGrid value is converted again, here through RetornaEnum, for the
            // percentage decision.
            Enumerados.NivelGrid nivelGrid = filtros.NivelGrid.RetornaEnum<Enumerados.NivelGrid>();

            // Calcula o total e o % de cada cliente em relação a todas as vendas
            if ((filtros.AgruparClientesGrupoEconomico && nivelGrid == Enumerados.NivelGrid.GrupoEconomico) ||
                (!filtros.AgruparClientesGrupoEconomico && nivelGrid == Enumerados.NivelGrid.Clientes))
            {
                // For the level picked by these two combinations the share is relative to the sum
                // of all entries loaded now; totals 250 and 750 give 25.0 and 75.0.
                decimal totalFaturamento = painelVendas.DadosPainel.Sum(x => x.Total);

                // A zero sum leaves every Perc unset instead of dividing by zero.
                if (totalFaturamento > 0)
                {
                    foreach (MV_DadosPainel item in painelVendas.DadosPainel)
                    {
                        item.Perc = (item.Total / totalFaturamento * 100).Round(1);
                    }
                }

                // The base used for the percentages is returned in FaturamentoTotal.
                painelVendas.FaturamentoTotal = totalFaturamento;
            }
            else
            {
                // For other levels the base is the Faturamento supplied in the filters, so the
                // percentages depend on what the caller passes; with 0 no percentages are set.
                if (filtros.Faturamento > 0)
                {
                    foreach (MV_DadosPainel item in painelVendas.DadosPainel)
                    {
                        item.Perc = (item.Total / filtros.Faturamento * 100).Round(1);
                    }
                }

                painelVendas.FaturamentoTotal = filtros.Faturamento;
            }

            // ---  Realiza a ordenação de acordo com o grid
            if (painelVendas.DadosPainel.Count > 0)
            {                
                // Print mode follows the column and direction chosen in the grid; otherwise
                // entries are ordered by description when CodigoAgrupamento is positive and by
                // descending Total when not.
                if (geraDadosImpressao)
                    painelVendas.DadosPainel = RealizaOrdenacaoDados(painelVendas.DadosPainel);
                else
                {
                    if (_filtrosConsultas.CodigoAgrupamento.Long() > 0)
                        painelVendas.DadosPainel = painelVendas.DadosPainel.OrderBy(x => x.Descricao).ToList();
                    else
                        painelVendas.DadosPainel = painelVendas.DadosPainel.OrderByDescending(x => x.Total).ToList();
                }
            }

            // Print rows follow the order of the sorted entries: for each entry, every collected
            // period row with the same CodClientes is copied with the entry's description
            // (indentation included), phone, and margin and share written as percentage text.
            if (geraDadosImpressao)
            {
                foreach (MV_DadosPainel dados in painelVendas.DadosPainel)
                {
                    foreach (ModelView.MV_DadosImpressao venda in vendasPeriodos)
                    {
                        if (venda.Cod.Equals(dados.CodClientes))
                        {
                            _clientesPeriodos.Add(new ModelView.MV_DadosImpressao()
                            {
                                Cod = dados.CodClientes,
                                Cliente = dados.Descricao,
                                Telefone = dados.Telefone,
                                DataUltimaVenda = venda.DataUltimaVenda,
                                Periodo = venda.Periodo,
                                ValorPeriodo = venda.ValorPeriodo,
                                Margem = dados.Margem + "%",
                                Perc = dados.Perc + "%"
                            });
                        }
                    }
                }
            }

            // Grid column headers come from the same periods list, keeping header positions
            // aligned with the period values.
            painelVendas.CabecalhoTextos = vendas.MontaCabecalhoGrid(filtros.Agrupamento, periodos);

            return painelVendas;
        }

        /// <summary>
        /// Sorts the entries for printing by the column name chosen in the grid; any direction
        /// other than Ascending sorts descending.
        /// </summary>
        private List<MV_DadosPainel> RealizaOrdenacaoDados(List<MV_DadosPainel> dadosPainel)
        {
            //Ordenação para impressão do relatório
            switch (_filtrosConsultas.ColunaOrdenacao)
            {
                case "codClientes":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.CodClientes).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.CodClientes).ToList();

                    break;
                case "Descricao":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.Descricao).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.Descricao).ToList();
                    break;
                case "Telefone":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.Telefone).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.Telefone).ToList();
                    break;
                case "DataUltimaVenda":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.DataUltimaVenda).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.DataUltimaVenda).ToList();
                    break;
                case "Total":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.Total).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.Total).ToList();
                    break;
                case "Margem":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.Margem).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.Margem).ToList();
                    break;
                case "Perc":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.Perc).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.Perc).ToList();
                    break;
                // P0 to P23 sort by the entry's property of the same name, each following the same
                // ascending or descending pattern.
                case "P0":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P0).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P0).ToList();
                    break;
                case "P1":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P1).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P1).ToList();
                    break;
                case "P2":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P2).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P2).ToList();
                    break;
                case "P3":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P3).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P3).ToList();
                    break;
                case "P4":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P4).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P4).ToList();
                    break;
                case "P5":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P5).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P5).ToList();
                    break;
                case "P6":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P6).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P6).ToList();
                    break;
                case "P7":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P7).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P7).ToList();
                    break;
                case "P8":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P8).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P8).ToList();
                    break;
                case "P9":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P9).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P9).ToList();
                    break;
                case "P10":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P10).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P10).ToList();
                    break;
                case "P11":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P11).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P11).ToList();
                    break;
                case "P12":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P12).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P12).ToList();
                    break;
                case "P13":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P13).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P13).ToList();
                    break;
                case "P14":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P14).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P14).ToList();
                    break;
                case "P15":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P15).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P15).ToList();
                    break;
                case "P16":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P16).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P16).ToList();
                    break;
                case "P17":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P17).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P17).ToList();
                    break;
                case "P18":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P18).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P18).ToList();
                    break;
                case "P19":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P19).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P19).ToList();
                    break;
                case "P20":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P20).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P20).ToList();
                    break;
                case "P21":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P21).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P21).ToList();
                    break;
                case "P22":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P22).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P22).ToList();
                    break;
                case "P23":
                    if (_filtrosConsultas.DirecaoOrdenacao == TreeListSortOrder.Ascending)
                        dadosPainel = dadosPainel.OrderBy(x => x.P23).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.P23).ToList();
                    break;
                // An unknown or empty column name falls back to the ordering used for the screen:
                // description when CodigoAgrupamento is positive, otherwise descending Total.
                default:
                    if (_filtrosConsultas.CodigoAgrupamento.Long() > 0)
                        dadosPainel = dadosPainel.OrderBy(x => x.Descricao).ToList();
                    else
                        dadosPainel = dadosPainel.OrderByDescending(x => x.Total).ToList();
                    break;
            }

            return dadosPainel;
        }

        /// <summary>
        /// Called by the report engine while it processes a subreport; only the Filtro subreport is
        /// supplied, with the list stored in GerarRelatorio.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", listFiltros));
            }
        }
    }
}
