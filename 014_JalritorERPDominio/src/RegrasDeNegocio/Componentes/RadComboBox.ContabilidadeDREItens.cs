/*
 * Fills a Telerik combo box with every DRE item of the accounting table, sorted by description.
 * There is no filter. Each item uses Cod as its value and Descricao as its text, and the blank
 * first row and checkbox options are passed through to the helper.
 */
using Evvavex.Util;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {
        public void MontaComboBoxContabilidadeDREItens(Telerik.Web.UI.RadComboBox ComboBox, bool CheckBox = false, bool branco = false)
        {

            // The query is not filtered. The projection carries only the two fields the helper's
            // selectors read.
            var resultado = (from con in db.TAB_ContabilidadeDreItens
                             orderby con.Descricao
                             select new
                             {
                                 con.Cod,
                                 con.Descricao

                             });


            Jalritor.Util.UI.RadComboBoxHelper<TAB_ContabilidadeDreItens>
                .MontaComboBox(ComboBox, resultado.ToList(),
                x => x.Cod,
                y => y.Descricao, branco, CheckBox);
        }
    }
}
