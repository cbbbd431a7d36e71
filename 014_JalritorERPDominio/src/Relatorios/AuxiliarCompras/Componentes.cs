/*
 * Builds a purchase-suggestion grid: it loads MV_AuxiliarCompras rows through
 * AuxiliarCompras.CarregarDados unless rows are passed in, drops excluded product/company pairs,
 * sorts them and binds them to a RadGrid. After binding, it sets column visibility from ConfGeral
 * settings and filters, writes period labels into the header, and chains Enter-key focus between
 * each row's text boxes. The db context and the flags set by the as* methods are shared state. The
 * as* methods must be called before MontaRadGridAuxiliarCompras, because
 * AdicionaTabulacaoComponentes reads those flags during binding.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Controls;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras
{
    public class Componentes
    {
        /// <summary>
        /// Context used for the data load and for the ConfGeral settings that control column
        /// visibility.
        /// </summary>
        private DataBaseEntities db;
        /// <summary>
        /// Session data that supplies the select-all value. It is used only when asMarcarTodos has
        /// also been called.
        /// </summary>
        private JsonDadosSessao _json;
        private bool _marcarTodos = false;
        /// <summary>
        /// When false, the row checkboxes keep whatever state they already had.
        /// </summary>
        private bool _atualizarChks = false;
        /// <summary>
        /// Uses the caller's context when one is given, so the loader and the settings reads share
        /// it. With null, it creates its own context.
        /// </summary>
        public Componentes(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
        /// <summary>
        /// Fluent setter. Its setting lasts for the life of this instance, because no method clears
        /// it.
        /// </summary>
        public Componentes asJsonDadosSessao(JsonDadosSessao json)
        {
            _json = json;
            return this;
        }
        /// <summary>
        /// Fluent setter. Once called, AdicionaTabulacaoComponentes overwrites every row checkbox
        /// on each bind.
        /// </summary>
        public Componentes asAtualizarChks()
        {
            _atualizarChks = true;
            return this;
        }
        public Componentes asMarcarTodos()
        {
            _marcarTodos = true;
            return this;
        }
        /// <summary>
        /// Returns the filtered, sorted rows after binding them. Passing dados skips the database
        /// load, for example to re-sort rows already held by the caller.
        /// </summary>
        public List<MV_AuxiliarCompras> MontaRadGridAuxiliarCompras(RadGrid gvwAuxiliarCompras, FiltrosAuxiliarCompras filtros, string ordem = "", Telerik.Web.UI.GridSortOrder asc = Telerik.Web.UI.GridSortOrder.Ascending, List<MV_AuxiliarCompras> dados = null)
        {
            if (dados == null)
                dados = new AuxiliarCompras(this.db).CarregarDados(filtros);

            // Removes a row only when both its Cod and its CodEmpresa match an excluded entry. A
            // null Excluidos makes the comparison false, so nothing is removed.
            if (filtros.Excluidos?.Count > 0)
            {
                dados = dados.Where(x => !filtros.Excluidos.Any(y => x.Cod.Equals(y.CodProduto) && x.CodEmpresa.Equals(y.CodEmpresa))).ToList();
            }

            switch (ordem)
            {
                case "Cod":
                    // Ties are always broken by CodEmpresa ascending, even in descending order.
                    // For example, two rows with Cod 7 come out with company 1 before company 2 in
                    // both directions.
                    if (asc == Telerik.Web.UI.GridSortOrder.Ascending)
                        dados = dados.OrderBy(x => x.Cod).ThenBy(x => x.CodEmpresa).ToList();
                    else
                        dados = dados.OrderByDescending(x => x.Cod).ThenBy(x => x.CodEmpresa).ToList();
                    break;
                case "Referencia":
                    if (asc == Telerik.Web.UI.GridSortOrder.Ascending)
                        dados = dados.OrderBy(x => x.Referencia).ThenBy(x => x.CodEmpresa).ToList();
                    else
                        dados = dados.OrderByDescending(x => x.Referencia).ThenBy(x => x.CodEmpresa).ToList();
                    break;
                case "Descricao":
                    if (asc == Telerik.Web.UI.GridSortOrder.Ascending)
                        dados = dados.OrderBy(x => x.Descricao).ThenBy(x => x.CodEmpresa).ToList();
                    else
                        dados = dados.OrderByDescending(x => x.Descricao).ThenBy(x => x.CodEmpresa).ToList();
                    break;
                case "Marca":
                    if (asc == Telerik.Web.UI.GridSortOrder.Ascending)
                        dados = dados.OrderBy(x => x.Marca).ThenBy(x => x.CodEmpresa).ToList();
                    else
                        dados = dados.OrderByDescending(x => x.Marca).ThenBy(x => x.CodEmpresa).ToList();
                    break;
                case "QuantidadeProdutosEmbalagem":
                    if (asc == Telerik.Web.UI.GridSortOrder.Ascending)
                        dados = dados.OrderBy(x => x.QuantidadeProdutosEmbalagem).ThenBy(x => x.CodEmpresa).ToList();
                    else
                        dados = dados.OrderByDescending(x => x.QuantidadeProdutosEmbalagem).ThenBy(x => x.CodEmpresa).ToList();
                    break;
                case "SugestaoCompra":
                    if (asc == Telerik.Web.UI.GridSortOrder.Ascending)
                        dados = dados.OrderBy(x => x.SugestaoCompra).ThenBy(x => x.CodEmpresa).ToList();
                    else
                        dados = dados.OrderByDescending(x => x.SugestaoCompra).ThenBy(x => x.CodEmpresa).ToList();
                    break;
                default:
                    // An empty or unknown ordem sorts by Cod ascending only, and asc is ignored.
                    dados = dados.OrderBy(x => x.Cod).ToList();
                    break;
            }

            gvwAuxiliarCompras.MasterTableView.GetColumn("QuantidadeProdutosEmbalagem").Visible = db.ConfGeral.MostrarQuantidadeEmbalagemAuxiliarCompras.Bool();

            // These two columns are shown before binding. AtualizaValoresPeriodosCabecalho may
            // hide them again when only the first period has a label.
            gvwAuxiliarCompras.MasterTableView.GetColumn("MediaGeral").Visible = true;
            gvwAuxiliarCompras.MasterTableView.GetColumn("TotalVendas").Visible = true;

            // Binding must come first, because the header and item controls read below exist only
            // after the grid is built.
            RegrasDeNegocio.Componentes.RadGridHelper.MontaRadGrid(gvwAuxiliarCompras, dados, gvwAuxiliarCompras.CurrentPageIndex);

            if (dados.Count() > 0)
            {
                // A null setting counts as false, so the company column stays hidden.
                gvwAuxiliarCompras.MasterTableView.GetColumn("Empresa").Visible = db.ConfGeral.AnalizarPorEmpresaAuxiliarCompras.GetValueOrDefault();

                AtualizaValoresPeriodosCabecalho(dados, ref gvwAuxiliarCompras);

                AdicionaTabulacaoComponentes(ref gvwAuxiliarCompras);
            }
            else
            {
                // With no rows there are no period labels to show, so all period and summary
                // columns are hidden.
                gvwAuxiliarCompras.MasterTableView.GetColumn("Empresa").Visible = false;
                gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo1").Visible = false;
                gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo2").Visible = false;
                gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo3").Visible = false;
                gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo4").Visible = false;
                gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo5").Visible = false;
                gvwAuxiliarCompras.MasterTableView.GetColumn("MediaGeral").Visible = false;
                gvwAuxiliarCompras.MasterTableView.GetColumn("TotalVendas").Visible = false;
            }

            // Applied in both branches, so it follows the filter whether or not rows exist.
            gvwAuxiliarCompras.MasterTableView.GetColumn("EstoqueMinimoSugerido").Visible = filtros.SugerirEstoqueMinimo;

            return dados;
        }
        /// <summary>
        /// Wires Enter-key focus per row: the suggestion box goes to the cost box of the same row,
        /// and the cost box goes to the next row's suggestion box. Each item must contain the three
        /// named controls.
        /// </summary>
        public void AdicionaTabulacaoComponentes(ref RadGrid gvwAuxiliarCompras)
        {
            for (int i = 0; i < gvwAuxiliarCompras.Items.Count; i++)
            {
                var txtSugestaoCompra = ((System.Web.UI.WebControls.TextBox)gvwAuxiliarCompras.Items[i].FindControl("txtSugestaoCompra"));
                // The last row wraps to the first. With 3 rows, i = 2 links to Items[0], so focus
                // cycles through the page.
                var txtSugestaoCompra2 = i == gvwAuxiliarCompras.Items.Count - 1 ? ((System.Web.UI.WebControls.TextBox)gvwAuxiliarCompras.Items[0].FindControl("txtSugestaoCompra")) : ((System.Web.UI.WebControls.TextBox)gvwAuxiliarCompras.Items[i + 1].FindControl("txtSugestaoCompra"));
                var txtCustoReposicao = ((System.Web.UI.WebControls.TextBox)gvwAuxiliarCompras.Items[i].FindControl("txtCustoReposicao"));
                var txtCustoReposicao2 = i == gvwAuxiliarCompras.Items.Count - 1 ? ((System.Web.UI.WebControls.TextBox)gvwAuxiliarCompras.Items[0].FindControl("txtCustoReposicao")) : ((System.Web.UI.WebControls.TextBox)gvwAuxiliarCompras.Items[i + 1].FindControl("txtCustoReposicao"));
                var chkProdutoSelecionado = ((System.Web.UI.WebControls.CheckBox)gvwAuxiliarCompras.Items[i].FindControl("chkProdutoSelecionado"));

                // With asMarcarTodos and session data, every row takes _json.MarcarTodos.
                // Otherwise a row is checked only when its suggestion parses above zero: "5" gives
                // checked and "0" gives unchecked.
                if (_atualizarChks)
                {
                    if (_json != null && _marcarTodos)
                    {
                        chkProdutoSelecionado.Checked = _json.MarcarTodos;
                    }
                    else
                    {
                        chkProdutoSelecionado.Checked = txtSugestaoCompra.Text.Decimal() > 0;
                    }
                }

                JavaScriptHelper.JSTabEnter(txtSugestaoCompra, txtCustoReposicao.ClientID);
                JavaScriptHelper.JSTabEnter(txtCustoReposicao, txtSugestaoCompra2.ClientID);
                // Sets the next row's suggestion-to-cost link ahead of time. It is the same link
                // that row's own iteration sets.
                JavaScriptHelper.JSTabEnter(txtSugestaoCompra2, txtCustoReposicao2.ClientID);
            }
        }
        /// <summary>
        /// Takes the period labels from the first row only, so all rows are treated as sharing
        /// them. The caller invokes it only when dados is non-empty, because per would otherwise be
        /// null.
        /// </summary>
        public void AtualizaValoresPeriodosCabecalho(List<MV_AuxiliarCompras> dados, ref RadGrid gvwAuxiliarCompras)
        {
            var per = dados.Select(x => new
            {
                x.Periodo1,
                x.Periodo2,
                x.Periodo3,
                x.Periodo4,
                x.Periodo5            
            }).FirstOrDefault();

            // Each header item is processed the same way. A header that lacks a literal leaves
            // that column's visibility unchanged.
            foreach (Telerik.Web.UI.GridItem item in gvwAuxiliarCompras.MasterTableView.GetItems(Telerik.Web.UI.GridItemType.Header))
            {
                Telerik.Web.UI.GridHeaderItem Header_item = (Telerik.Web.UI.GridHeaderItem)item;

                System.Web.UI.WebControls.Literal ltrAverage1 = (System.Web.UI.WebControls.Literal)Header_item.FindControl("ltrHeader1") as System.Web.UI.WebControls.Literal;
                if (ltrAverage1 != null)
                {
                    // An empty label hides its period column. A non-empty one shows the column and
                    // puts the label in the header.
                    if (string.IsNullOrEmpty(per.Periodo1))
                    {
                        gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo1").Visible = false;
                    }
                    else
                    {
                        gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo1").Visible = true;
                        ltrAverage1.Text = per.Periodo1;
                        ltrAverage1.DataBind();
                    }
                }

                System.Web.UI.WebControls.Literal ltrAverage2 = (System.Web.UI.WebControls.Literal)Header_item.FindControl("ltrHeader2") as System.Web.UI.WebControls.Literal;
                if (ltrAverage2 != null)
                {
                    if (string.IsNullOrEmpty(per.Periodo2))
                    {
                        gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo2").Visible = false;
                    }
                    else
                    {
                        gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo2").Visible = true;
                        ltrAverage2.Text = per.Periodo2;
                    }
                }

                System.Web.UI.WebControls.Literal ltrAverage3 = (System.Web.UI.WebControls.Literal)Header_item.FindControl("ltrHeader3") as System.Web.UI.WebControls.Literal;
                if (ltrAverage3 != null)
                {
                    if (string.IsNullOrEmpty(per.Periodo3))
                    {
                        gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo3").Visible = false;
                    }
                    else
                    {
                        gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo3").Visible = true;
                        ltrAverage3.Text = per.Periodo3;
                    }
                }

                System.Web.UI.WebControls.Literal ltrAverage4 = (System.Web.UI.WebControls.Literal)Header_item.FindControl("ltrHeader4") as System.Web.UI.WebControls.Literal;
                if (ltrAverage4 != null)
                {
                    if (string.IsNullOrEmpty(per.Periodo4))
                    {
                        gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo4").Visible = false;
                    }
                    else
                    {
                        gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo4").Visible = true;
                        ltrAverage4.Text = per.Periodo4;
                    }
                }

                System.Web.UI.WebControls.Literal ltrAverage5 = (System.Web.UI.WebControls.Literal)Header_item.FindControl("ltrHeader5") as System.Web.UI.WebControls.Literal;
                if (ltrAverage5 != null)
                {
                    if (string.IsNullOrEmpty(per.Periodo5))
                    {
                        gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo5").Visible = false;
                    }
                    else
                    {
                        gvwAuxiliarCompras.MasterTableView.GetColumn("Periodo5").Visible = true;
                        ltrAverage5.Text = per.Periodo5;
                    }
                }

                // When only the first period has a label, an average and a total would repeat that
                // single period, so both summary columns are hidden. For example, labels set only
                // for Periodo1 hide MediaGeral and TotalVendas.
                if (string.IsNullOrEmpty(per.Periodo2) &&
                    string.IsNullOrEmpty(per.Periodo3) &&
                    string.IsNullOrEmpty(per.Periodo4) &&
                    string.IsNullOrEmpty(per.Periodo5))
                {
                    gvwAuxiliarCompras.MasterTableView.GetColumn("MediaGeral").Visible = false;
                    gvwAuxiliarCompras.MasterTableView.GetColumn("TotalVendas").Visible = false;
                }
            }
        }
    }
}
