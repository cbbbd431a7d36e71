// Fillers of the seed screens' combo boxes (the seed treatments of the addendum term's lot grid).
using System.Linq;
using Jalritor.Util.UI;
using RCB = Telerik.Web.UI.RadComboBox;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {
        /// <summary>
        /// The seed treatments, by description.
        /// </summary>
        public void MontaComboBoxSementesTratamento(RCB comboBox, bool branco, bool mostraCheckBox = false)
        {
            var lista = db.TAB_SementesTratamentos.OrderBy(tra => tra.Descricao).Select(tra => new { tra.Cod, tra.Descricao }).ToList();

            comboBox.Items.Clear();
            RadComboBoxHelper.MontaComboBox(comboBox, lista, branco, "Cod", "Descricao", mostraCheckBox);
        }

        /// <summary>
        /// Shows a stored value in a combo filled by one of the Monta* methods: with mostraCheckBox
        /// the item(s) of the value (a comma-separated list) are checked, else the item is selected
        /// (the first, blank, item when none has the value).
        /// </summary>
        public void MostraComboBox(RCB comboBox, string valor, bool mostraCheckBox)
        {
            comboBox.CheckBoxes = mostraCheckBox;
            RadComboBoxHelper.MostraComboBox(comboBox, valor);
        }
    }
}
