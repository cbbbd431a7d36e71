/*
 * Turns an indicator's data source and grouping code into the kind of value the grouping holds,
 * then shows only the matching one of four selector controls and fills it. ValorDoAgrupamento
 * decides the kind; MontaComboBoxValorAgrupamentoSequencia first hides all four controls, then
 * sends dates to the drop-down list through Periodos, clients and products to the web-service
 * combo, product groups to the tree combo, and every remaining kind to the plain combo through
 * Registros and Preencher. All database reads go through the single context kept in _db.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;
using RCB = Telerik.Web.UI.RadComboBox;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    /// <summary>
    /// Selectors of an indicator's grouping values (a goal's value for a client, a month...): of
    /// the four controls a row holds, the one that fits the grouping is shown and filled with the
    /// codes the indicator's query gives as CodAgrupamento (FonteDadosIndicadores): dates as the
    /// period labels it writes, clients and products through the data web service, product groups
    /// in the tree selector, the other records in the plain one.
    /// </summary>
    public class Componentes
    {
        /// <summary>
        /// Context shared by every query of this instance; it comes from the caller or is created
        /// here, so one Componentes reuses the same context across calls.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Passing an existing context lets these reads share it with the caller; with null, a new
        /// one is opened.
        /// </summary>
        public Componentes(DataBaseEntities db = null)
        {
            if (db != null) _db = db; else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Kind of record a grouping value refers to; Nenhum means no selector applies and every
        /// control stays hidden.
        /// </summary>
        private enum Valor { Data, Empresa, NaturezaOperacao, Cliente, Cidade, Estado, Vendedor, Produto, GrupoProduto, Categoria, CentrosDeCusto, MarcaProduto, StatusPedido, GrupoSimilaridade, Nenhum }

        /// <summary>
        /// What the grouping's values are, by the indicator's source (invoices, orders, cash
        /// movements, income statement).
        /// </summary>
        private static Valor ValorDoAgrupamento(FonteDados fonteDados, int tipoAgrupamento)
        {
            // Checked before the source, so any code in the date range means a date for every
            // source, including the cash-movement ones.
            if (tipoAgrupamento >= (int)TipoPeriodoData.DataAno && tipoAgrupamento <= (int)TipoPeriodoData.DataDia)
                return Valor.Data;
            switch (fonteDados)
            {
                case FonteDados.NotasValor:
                case FonteDados.NotasQuantidade:
                    // The grouping code is cast to the enum of the source's own grouping set, so
                    // the same number can mean different things for invoices, orders and finance.
                    switch ((AgrupamentoIndicadorNotas)tipoAgrupamento)
                    {
                        case AgrupamentoIndicadorNotas.Empresa: return Valor.Empresa;
                        case AgrupamentoIndicadorNotas.NaturezaOperacao: return Valor.NaturezaOperacao;
                        case AgrupamentoIndicadorNotas.Cliente: return Valor.Cliente;
                        case AgrupamentoIndicadorNotas.Cidade: return Valor.Cidade;
                        case AgrupamentoIndicadorNotas.Estado: return Valor.Estado;
                        case AgrupamentoIndicadorNotas.Vendedor: return Valor.Vendedor;
                        case AgrupamentoIndicadorNotas.Produto: return Valor.Produto;
                        case AgrupamentoIndicadorNotas.GrupoProduto: return Valor.GrupoProduto;
                        case AgrupamentoIndicadorNotas.Categoria: return Valor.Categoria;
                        case AgrupamentoIndicadorNotas.CentrosDeCusto: return Valor.CentrosDeCusto;
                        case AgrupamentoIndicadorNotas.MarcaProduto: return Valor.MarcaProduto;
                        case AgrupamentoIndicadorNotas.GrupoSimilaridade: return Valor.GrupoSimilaridade;
                    }
                    break;
                case FonteDados.PedidosValor:
                case FonteDados.PedidosQuantidade:
                    switch ((AgrupamentoIndicadorPedidos)tipoAgrupamento)
                    {
                        case AgrupamentoIndicadorPedidos.Empresa: return Valor.Empresa;
                        case AgrupamentoIndicadorPedidos.NaturezaOperacao: return Valor.NaturezaOperacao;
                        case AgrupamentoIndicadorPedidos.Cliente: return Valor.Cliente;
                        case AgrupamentoIndicadorPedidos.Cidade: return Valor.Cidade;
                        case AgrupamentoIndicadorPedidos.Estado: return Valor.Estado;
                        // The main and auxiliary seller groupings both pick from the same employee
                        // list.
                        case AgrupamentoIndicadorPedidos.Vendedor:
                        case AgrupamentoIndicadorPedidos.VendedorAuxiliar: return Valor.Vendedor;
                        case AgrupamentoIndicadorPedidos.Produto: return Valor.Produto;
                        case AgrupamentoIndicadorPedidos.GrupoProduto: return Valor.GrupoProduto;
                        case AgrupamentoIndicadorPedidos.Categoria: return Valor.Categoria;
                        case AgrupamentoIndicadorPedidos.MarcaProduto: return Valor.MarcaProduto;
                        case AgrupamentoIndicadorPedidos.StatusPedido: return Valor.StatusPedido;
                        case AgrupamentoIndicadorPedidos.GrupoSimilaridade: return Valor.GrupoSimilaridade;
                    }
                    break;
                case FonteDados.FinanceiroDRE:
                    // The statement's only grouping is its period, by month.
                    if (tipoAgrupamento == (int)AgrupamentoIndicadorFinanceiroDre.Periodo) return Valor.Data;
                    break;
                // Every source not named above falls here; only its company and cost-centre
                // groupings have a selector.
                default:
                    switch ((AgrupamentoIndicadorFinanceiro)tipoAgrupamento)
                    {
                        case AgrupamentoIndicadorFinanceiro.Empresa: return Valor.Empresa;
                        case AgrupamentoIndicadorFinanceiro.CentrosDeCusto: return Valor.CentrosDeCusto;
                    }
                    break;
            }
            // Unmatched codes give Nenhum, which leaves all controls hidden rather than throwing.
            return Valor.Nenhum;
        }

        /// <summary>
        /// Shows and fills the selector of the grouping's values; the other three are hidden.
        /// somenteAtivos leaves inactive companies, operation types and employees out (a new goal
        /// takes current records; filtering stored goals may need the old ones).
        /// </summary>
        public void MontaComboBoxValorAgrupamentoSequencia(ref RCB comboBoxWebService, ref RCB comboBox, ref RCB comboBoxTreeView, ref DropDownList dropDownList,
            FonteDados fonteDados, int tipoAgrupamento, bool primeiraLinhaEmBranco, bool somenteAtivos)
        {
            // Hiding all four first means that whichever branch returns early, at most one control
            // ends up visible; null controls are skipped.
            foreach (var controle in new System.Web.UI.Control[] { comboBoxWebService, comboBox, comboBoxTreeView, dropDownList })
                if (controle != null) controle.Visible = false;

            Valor valor = ValorDoAgrupamento(fonteDados, tipoAgrupamento);
            switch (valor)
            {
                case Valor.Nenhum:
                    return;
                case Valor.Data:
                    // A missing control just returns, leaving every selector hidden.
                    if (dropDownList == null) return;
                    dropDownList.Visible = true;
                    dropDownList.Items.Clear();
                    if (primeiraLinhaEmBranco) dropDownList.Items.Add(new ListItem(string.Empty, string.Empty));
                    // The income statement is always listed by month, whatever its code; other
                    // sources pass their own date code, and the labels always center on the
                    // current year.
                    foreach (string periodo in Periodos(fonteDados == FonteDados.FinanceiroDRE ? (int)TipoPeriodoData.DataMes : tipoAgrupamento, DateTime.Today.Year))
                        dropDownList.Items.Add(new ListItem(periodo, periodo));
                    return;
                case Valor.Cliente:
                    if (comboBoxWebService == null) return;
                    comboBoxWebService.Visible = true;
                    comboBoxWebService.Items.Clear();
                    // Clients and products are not loaded here; the combo is set to ask the web
                    // service for them by name as the user types.
                    RadComboBoxHelper.MontaComboBoxWebService(comboBoxWebService, "RetornaClientes", "~/ws_retornaDados.asmx", typeof(TAB_Clientes).Name);
                    return;
                case Valor.Produto:
                    if (comboBoxWebService == null) return;
                    comboBoxWebService.Visible = true;
                    comboBoxWebService.Items.Clear();
                    RadComboBoxHelper.MontaComboBoxWebService(comboBoxWebService, "RetornaProdutos", "~/ws_retornaDados.asmx", typeof(TAB_Produtos).Name);
                    return;
                case Valor.GrupoProduto:
                    if (comboBoxTreeView == null) return;
                    comboBoxTreeView.Visible = true;
                    // Ordered by Nivel so the tree follows the group hierarchy; labels are built
                    // after ToList, in memory, giving "Nivel - Descricao", or just Descricao when
                    // Nivel is empty.
                    Preencher(comboBoxTreeView, _db.TAB_ProdutosGrupos.OrderBy(g => g.Nivel)
                        .Select(g => new { g.Cod, g.Nivel, g.Descricao }).ToList()
                        .Select(g => new KeyValuePair<string, string>(g.Cod.ToString(), string.IsNullOrEmpty(g.Nivel) ? g.Descricao : g.Nivel + " - " + g.Descricao)), primeiraLinhaEmBranco);
                    return;
            }

            // Reached only by the kinds the switch did not return for: company, operation type,
            // city, state, seller, category, cost centre, brand, order status and similarity
            // group.
            if (comboBox == null) return;
            comboBox.Visible = true;
            Preencher(comboBox, Registros(valor, somenteAtivos), primeiraLinhaEmBranco);
        }

        /// <summary>
        /// Code and name of the records a grouping's value is, by name.
        /// </summary>
        private IEnumerable<KeyValuePair<string, string>> Registros(Valor valor, bool somenteAtivos)
        {
            // Each case fills this with code and label so one sort and conversion at the end
            // serves them all.
            IEnumerable<(int Cod, string Descricao)> lista;
            switch (valor)
            {
                case Valor.Empresa:
                    // Each query projects an anonymous type and calls ToList before building the
                    // tuple, because tuple literals cannot appear in the expression tree sent to
                    // the database.
                    lista = _db.TAB_Empresas.Where(e => !somenteAtivos || e.Ativo).Select(e => new { e.Cod, e.Descricao }).ToList().Select(e => (e.Cod, e.Descricao));
                    break;
                case Valor.NaturezaOperacao:
                    // Inativo != true keeps rows whose flag is null, so only operation types
                    // explicitly marked inactive are dropped.
                    lista = _db.TAB_NaturezaOperacao.Where(n => !somenteAtivos || n.Inativo != true).Select(n => new { n.Cod, n.Descricao }).ToList().Select(n => (n.Cod, n.Descricao));
                    break;
                case Valor.Cidade:
                    // The state is appended to the city name, so cities with the same name in
                    // different states can be told apart.
                    lista = _db.TAB_Cidades.Select(c => new { c.Cod, c.Descricao, c.Estado }).ToList().Select(c => (c.Cod, c.Descricao + " - " + c.Estado));
                    break;
                case Valor.Vendedor:
                    // Ativo != false keeps employees with a null flag, the opposite default from
                    // companies, where only a true Ativo passes.
                    lista = _db.TAB_Funcionarios.Where(f => !somenteAtivos || f.Ativo != false).Select(f => new { f.Cod, f.Descricao }).ToList().Select(f => (f.Cod, f.Descricao));
                    break;
                case Valor.Categoria:
                    lista = _db.TAB_Categorias.Select(c => new { c.Cod, c.Descricao }).ToList().Select(c => (c.Cod, c.Descricao));
                    break;
                case Valor.CentrosDeCusto:
                    lista = _db.TAB_CentrosCusto.Select(c => new { c.Cod, c.Descricao }).ToList().Select(c => (c.Cod, c.Descricao));
                    break;
                case Valor.MarcaProduto:
                    lista = _db.TAB_ProdutosMarcas.Select(m => new { m.Cod, m.Descricao }).ToList().Select(m => (m.Cod, m.Descricao));
                    break;
                case Valor.StatusPedido:
                    lista = _db.TAB_PedidosStatus.Select(s => new { s.Cod, s.Descricao }).ToList().Select(s => (s.Cod, s.Descricao));
                    break;
                case Valor.Estado:
                    // States have no code of their own: the distinct non-empty state strings from
                    // cities serve as both key and label, sorted after loading.
                    return _db.TAB_Cidades.Where(c => c.Estado != null && c.Estado != "").Select(c => c.Estado).Distinct().ToList()
                        .OrderBy(e => e).Select(e => new KeyValuePair<string, string>(e, e));
                case Valor.GrupoSimilaridade:
                    return _db.TAB_Produtos.Where(p => p.GrupoSimilaridade != null && p.GrupoSimilaridade != "").Select(p => p.GrupoSimilaridade).Distinct().ToList()
                        .OrderBy(g => g).Select(g => new KeyValuePair<string, string>(g, g));
                // Kinds that have their own control (client, product, product group, date) or none
                // get an empty list here.
                default:
                    return Enumerable.Empty<KeyValuePair<string, string>>();
            }
            // Sorted by label, with the numeric code turned to string to be the item's value.
            return lista.OrderBy(x => x.Descricao).Select(x => new KeyValuePair<string, string>(x.Cod.ToString(), x.Descricao));
        }

        private static void Preencher(RCB comboBox, IEnumerable<KeyValuePair<string, string>> itens, bool primeiraLinhaEmBranco)
        {
            comboBox.Items.Clear();
            // The first item seen for a key is kept and later duplicates are dropped, so a
            // repeated code cannot cause a failure when the items are added.
            var dados = new Dictionary<string, string>();
            foreach (var item in itens)
                if (!dados.ContainsKey(item.Key)) dados.Add(item.Key, item.Value);
            comboBox.MontaComboBox(dados, primeiraLinhaEmBranco);
        }

        /// <summary>
        /// The labels the indicator's query writes for a date grouping (FonteDadosIndicadores):
        /// years around the given one, and the semesters, quarters, months, weeks and days of it
        /// and its neighbours (days of the given year only).
        /// </summary>
        private static IEnumerable<string> Periodos(int agrupamento, int ano)
        {
            // Three years: the previous, the given and the next; for a year Y the month list is
            // 01/Y-1 to 12/Y+1, 36 labels in year order.
            var anos = Enumerable.Range(ano - 1, 3);
            switch ((TipoPeriodoData)agrupamento)
            {
                case TipoPeriodoData.DataAno:
                    // Six labels from four years back to one ahead: for Y, Y-4 to Y+1.
                    return Enumerable.Range(ano - 4, 6).Select(a => a.ToString());
                case TipoPeriodoData.DataSemestre:
                    return anos.SelectMany(a => new[] { "01/" + a, "02/" + a });
                case TipoPeriodoData.DataTrimestre:
                    // Quarters are single digits, so a literal "0" prefix gives "01/Y" to "04/Y",
                    // 12 labels over the three years.
                    return anos.SelectMany(a => Enumerable.Range(1, 4).Select(t => "0" + t + "/" + a));
                case TipoPeriodoData.DataMes:
                    return anos.SelectMany(a => Enumerable.Range(1, 12).Select(m => m.ToString("00") + "/" + a));
                case TipoPeriodoData.DataSemana:
                    // Weeks run 01 to 53 in every year, 159 labels, even in years with only 52
                    // weeks.
                    return anos.SelectMany(a => Enumerable.Range(1, 53).Select(s => s.ToString("00") + "/" + a));
                default:
                    // Days and any other code end here: one label per day of the given year only,
                    // 365 or 366 by the gap to the next 1 January, written dd/MM/yyyy with the
                    // invariant culture so the separator stays "/".
                    var inicio = new DateTime(ano, 1, 1);
                    return Enumerable.Range(0, (inicio.AddYears(1) - inicio).Days).Select(d => inicio.AddDays(d).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture));
            }
        }
    }
}
