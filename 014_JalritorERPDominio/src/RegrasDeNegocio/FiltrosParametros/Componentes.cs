/*
 * Turns a filter row's web controls into plain values: the grid path reads each data row's
 * DataKeys, while both combo methods share one helper that differs only in the control ID it looks
 * for inside the chosen list view item. No state is kept between calls besides the context.
 */
using System.Collections.Generic;
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Telerik.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros
{
    /// <summary>
    /// Reads the values a user picked in the filter list of a report, spreadsheet or dashboard:
    /// the items listed in a row's grid (gvwItensLista, keyed by CodItem and DescricaoItem) or
    /// checked (else selected) in the row's combo (drlCampo, and drlCampoAuxiliar for the
    /// auxiliary field).
    /// </summary>
    public class Componentes
    {
        private DataBaseEntities _db;

        /// <summary>
        /// With no context given, the instance creates its own DataBaseEntities.
        /// </summary>
        public Componentes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public List<MV_ListaItens> RetornaItensGrid(GridView grid)
        {
            var itens = new List<MV_ListaItens>();
            // A null grid gives an empty list, so callers can loop without a check.
            if (grid == null)
                return itens;

            foreach (GridViewRow linha in grid.Rows)
            {
                // Header, footer and pager rows are skipped, and so is a row whose index has no
                // DataKeys entry, so the lookup below stays in range.
                if (linha.RowType != DataControlRowType.DataRow || linha.RowIndex >= grid.DataKeys.Count)
                    continue;

                // A null key value gives a null CodItem or DescricaoItem instead of throwing.
                var chave = grid.DataKeys[linha.RowIndex];
                itens.Add(new MV_ListaItens
                {
                    CodItem = chave["CodItem"]?.ToString(),
                    DescricaoItem = chave["DescricaoItem"]?.ToString()
                });
            }

            return itens;
        }

        public Dictionary<string, string> RetornaItensAdd(ListView listView, int indiceItem)
        {
            return ItensCombo(listView, indiceItem, "drlCampo");
        }

        public Dictionary<string, string> RetornaItensCamposAuxiliaresAdd(ListView listView, int indiceItem)
        {
            return ItensCombo(listView, indiceItem, "drlCampoAuxiliar");
        }

        private static Dictionary<string, string> ItensCombo(ListView listView, int indiceItem, string idCombo)
        {
            var itens = new Dictionary<string, string>();
            // A null list view or an index outside its items gives an empty dictionary.
            if (listView == null || indiceItem < 0 || indiceItem >= listView.Items.Count)
                return itens;

            var combo = listView.Items[indiceItem].FindControl(idCombo) as RadComboBox;
            if (combo == null)
                return itens;

            // Checked items win when there are any, with no filter on their Value; otherwise only
            // selected items with a non-empty Value count. For example, checked A and B with C
            // selected give only A and B.
            var escolhidos = combo.CheckedItems.Count > 0
                ? combo.CheckedItems.ToList()
                : combo.Items.Cast<RadComboBoxItem>().Where(x => x.Selected && !string.IsNullOrEmpty(x.Value)).ToList();

            // Keyed by Value, so a repeated value keeps the first item's text instead of making
            // Add throw.
            foreach (var item in escolhidos)
                if (!itens.ContainsKey(item.Value))
                    itens.Add(item.Value, item.Text);

            return itens;
        }
    }
}
