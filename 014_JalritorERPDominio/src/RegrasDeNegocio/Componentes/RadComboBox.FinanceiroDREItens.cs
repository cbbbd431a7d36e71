/*
 * Fills a Telerik combo box with the financial DRE items that belong to one parent DRE. The item
 * text can carry the code as a prefix, and sorting by that text is optional. The options are
 * passed through to the shared helper.
 */
using Evvavex.Util;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {
        public void MontaComboBoxFinanceiroDREItens(Telerik.Web.UI.RadComboBox ComboBox, int codFinanceiroDre, bool CheckBox = false, bool branco = false, bool somenteDescricao = true, string separadorDescricao = " - ", bool ordernarDescricao = true)
        {

            // With somenteDescricao false, Cod 5 and "Receita" with the default separator become
            // "5 - Receita". Otherwise the text is the description alone.
            var resultado = db.TAB_FinanceiroDreItens.Where(fin => fin.CodFinanceiroDre == codFinanceiroDre)
                            .Select(fin => new
                             {
                                 fin.Cod,
                                 Descricao = somenteDescricao ? fin.Descricao : fin.Cod + separadorDescricao + fin.Descricao

                             });

            // Sorting comes after the projection, so it orders by the composed text. When the code
            // prefix is present, the code string decides the order.
            if (ordernarDescricao) resultado = resultado.OrderBy(x => x.Descricao);
            Jalritor.Util.UI.RadComboBoxHelper<TAB_FinanceiroDreItens>
                .MontaComboBox(ComboBox, resultado.ToList(),
                x => x.Cod,
                y => y.Descricao, branco, CheckBox);
        }

    }
}
