/*
 * Fills Telerik RadComboBox controls with cities, states, crops and crop types read from the db
 * context. Lists are built either by a web service that loads all cities, or by LINQ queries whose
 * rows carry Cod and Descricao. Those rows are handed to RadComboBoxHelper, along with the flags
 * for a blank entry and checkboxes. States have no table of their own here and are derived from
 * the city rows.
 */
using System;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Telerik.Web.UI;
using System.Collections.Generic;
using Jalritor.Util.UI;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {
        public void MontaComboBoxCidades(Telerik.Web.UI.RadComboBox ComboBox, string estado = "", bool branco = false, bool mostraCheckBox = false, List<int> codCidades = null)
        {
            // Only when both filters are absent does the combo load every city through the web
            // service; an empty, non-null codCidades list goes to the query below and yields no
            // cities.
            if (string.IsNullOrEmpty(estado) && codCidades == null) // traz todas quando nenhum estado for passado
                RadComboBoxHelper.MontaComboBoxWebService(ComboBox, "RetornaCidades", "~/WS_RetornaDados.asmx", "TAB_Cidades");
            else
            {
                var dados = db.TAB_Cidades.Select(cid => new { Cod = cid.Cod, Descricao = cid.Descricao + " - " + cid.Estado, Estado = cid.Estado });
                // When both a state and city codes are given, the state wins and codCidades is
                // ignored.
                if (!string.IsNullOrEmpty(estado))
                    dados = dados.Where(x => x.Estado == estado);
                else
                    dados = dados.Where(x => codCidades.Contains(x.Cod));
                // Item text joins name and state, e.g. "Campinas" and "SP" become "Campinas - SP".
                RadComboBoxHelper<TAB_Cidades>.MontaComboBox(ComboBox, dados.ToList<object>(), x => x.Cod, y => y.Descricao, branco, mostraCheckBox);
            }
        }

        public void MostraCidadeWebService(Telerik.Web.UI.RadComboBox drlCodCidades, int codCidades)
        {
            // Old items and typed text are cleared first so the combo ends up holding only this
            // one city.
            drlCodCidades.Items.Clear();
            drlCodCidades.Text = string.Empty;

            var query = from cid in db.TAB_Cidades.Where(cid => cid.Cod == codCidades)
                        select new MV_CidadeComboBox
                        {
                            Cod = cid.Cod,
                            Descricao = cid.Descricao,
                            Estado = cid.Estado
                        };

            MV_CidadeComboBox cidade = query.FirstOrDefault();
            // An unknown code leaves the control cleared by the helper instead of showing a stale
            // entry.
            if (cidade == null)
                LimparCamposHelper.Limpar(drlCodCidades);
            else
            {
                RadComboBoxItem item = new RadComboBoxItem
                {
                    Value = cidade.Cod.ToString(),
                    Text = cidade.Descricao + " - " + cidade.Estado
                };
                drlCodCidades.Items.Add(item);
                // The value is selected only after the item is added, so a matching item exists to
                // select.
                drlCodCidades.SelectedValue = codCidades.ToString();
            }
        }

        public void MontaComboBoxEstados(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false, bool mostraCheckBox = false)
        {
            // Distinct keeps one row per state code, so ToDictionary gets unique keys; a state
            // with no city rows never appears.
            var dados = (from cid in db.TAB_Cidades
                         select new { Cod = cid.Estado, Descricao = cid.Estado }).Distinct().OrderBy(x => x.Descricao);
            RadComboBoxHelper.MontaComboBox(ComboBox, dados.ToDictionary(x => x.Cod, y => y.Descricao), branco, mostraCheckBox);
        }

        public void MontaComboBoxCulturas(Telerik.Web.UI.RadComboBox comboBox, bool branco, bool mostraCheckBox = false, bool somenteCultivares = false)
        {
            // Left join: crops without a type stay in the list with CodCulturasTipos set to 0.
            var dados = from cult in db.TAB_Culturas
                        from cultipo in db.TAB_CulturasTipos.Where(x => cult.CodCulturasTipos == x.Cod).DefaultIfEmpty()
                        select new
                        {
                            Cod = cult.Cod,
                            Descricao = cult.Descricao,
                            CodCulturasTipos = cult.CodCulturasTipos ?? 0,
                        };

            // With somenteCultivares, untyped crops are dropped and the rest are ordered by type
            // code rather than by name.
            if (somenteCultivares)
                dados = dados.Where(x => x.CodCulturasTipos > 0).OrderBy(x => x.CodCulturasTipos);
            else
                dados = dados.OrderBy(x => x.Descricao);

            RadComboBoxHelper<TAB_Culturas>.MontaComboBox(comboBox, dados.ToList<object>(), x => x.Cod, y => y.Descricao, branco, mostraCheckBox);
        }

        public void MontaComboBoxCulturasTipos(Telerik.Web.UI.RadComboBox comboBox, bool branco, bool mostraCheckBox = false)
        {
            // Only active types are listed, read without change tracking and ordered by
            // description.
            var dados = (from cult in db.TAB_CulturasTipos
                         where cult.Ativo == true
                         select new { Cod = cult.Cod, Descricao = cult.Descricao }).AsNoTracking();

            dados = dados.OrderBy(x => x.Descricao);
            RadComboBoxHelper<TAB_CulturasTipos>.MontaComboBox(comboBox, dados.ToList<object>(), x => x.Cod, y => y.Descricao, branco, mostraCheckBox);
        }
    }
}
