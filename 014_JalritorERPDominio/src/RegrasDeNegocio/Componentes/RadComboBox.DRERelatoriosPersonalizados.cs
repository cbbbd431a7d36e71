/*
 * Fills Telerik RadComboBox controls with data from the ERP context `db`: financial DRE entries,
 * the data-source tables the session user may use, and the options of a custom report filter
 * parameter. Each method builds Cod/Descricao pairs, a generated table or a dictionary and passes
 * it to a shared combo helper with flags for a blank entry and checkboxes.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    using Jalritor.Util.UI;
    using Telerik.Web.UI;
    using System.Linq;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using System.Data.SqlClient;
    using System.Data;


    public partial class RadComboBox
    {
        public void MontaComboBoxFinanceiroDRE(Telerik.Web.UI.RadComboBox comboBox, bool CheckBox = false, bool branco = false)
        {
            var lista = from fin in db.TAB_FinanceiroDre.OrderBy(fin => fin.Cod) select new { fin.Cod, fin.Descricao };

            RadComboBoxHelper<TAB_FinanceiroDre>.MontaComboBox(comboBox, lista.ToList<object>(), x => x.Cod, y => y.Descricao, branco, CheckBox);

        }

        public void MontaComboBoxTabelasFontesDados(Telerik.Web.UI.RadComboBox ComboBox, bool branco = false)
        {
            // Left-joins each source table with its permission rows, and DefaultIfEmpty keeps
            // tables that have no permissions. A table stays when the user owns it or appears in
            // one of its permission rows. Grouping by Cod and Descricao removes repeats when
            // several rows match.
            var tabelas = db.TAB_TabelasFonteDados.SelectMany(font => db.TAB_TabelasFonteDadosPermissoes.Where(perm => font.Cod == perm.CodTabelasFonteDados).DefaultIfEmpty(), (font, perm) => new { font, perm })
                            .Where(fontePerm => ((fontePerm.font.CodUsuarios == db.SessionUser.Cod) || (fontePerm.perm.CodUsuarios == db.SessionUser.Cod))).GroupBy(fontePerm => new { Cod = fontePerm.font.Cod, Descricao = fontePerm.font.Descricao }, fontePerm => fontePerm.font).Select(g => new { Cod = g.Key.Cod, Descricao = g.Key.Descricao }).OrderBy(x => x.Descricao);

            RadComboBoxHelper<TAB_TabelasFonteDados>.MontaComboBox(ComboBox, tabelas.ToList<object>(), x => x.Cod, y => y.Descricao, branco, false);


        }


        public void MontaComboBoxGeradorRelatoriosPersonalizados(Telerik.Web.UI.RadComboBox comboBox, int codFiltrosParametros, TipoComponenteFiltrosParametros tipoComponente, bool branco = false, bool mostraCheckBox = false)
        {
            switch (tipoComponente)
            {
                case TipoComponenteFiltrosParametros.BancoDados:
                    // Runs the component's stored SQL, whose result must expose Cod and Descricao
                    // columns. An unknown code leaves the combo unchanged.
                    var comp = db.TAB_FiltrosParametrosPersonalizados.Find(codFiltrosParametros);
                    if (comp != null)
                        comboBox.MontaComboBox(db.GerarTabela(comp.ConsultaSQLComponentePersonalizado, "tab"), branco, mostraCheckBox, "Cod", "Descricao");
                    break;
                case TipoComponenteFiltrosParametros.Personalizado:
                // Personalizado and any other type read the parameter's fixed item list.
                default:
                    var lista = from grp in db.TAB_FiltrosParametrosPersonalizadosItens.Where(grp => grp.CodFiltrosParametrosPersonalizados == codFiltrosParametros) select new { CodItem = grp.Cod, Cod = grp.Valor, grp.Descricao };
                    // Item Valor is the key and Descricao the text, ordered by item Cod.
                    // ToDictionary throws if two items share a Valor.
                    comboBox.MontaComboBox(lista.OrderBy(x => x.CodItem).ToDictionary(x => x.Cod, x => x.Descricao), branco, mostraCheckBox);
                    break;
            }

        }
    }

}
