/*
 * Fills a Telerik combo box with the active inscriptions of one client. Each item has the
 * inscription's Cod as its value. Its text joins the inscription, an optional description, the
 * city and the address parts.
 */
using Evvavex.Util;
using System.Linq;
using System.Web;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {

        public void MontaComboClientesInscricoes(Telerik.Web.UI.RadComboBox radComboBox, int codClientes, bool mostraCheckBox = false, bool primeiraLinhaEmBranco = false)
        {
            // Read once before the query, so the flag enters the query as a fixed value rather
            // than being evaluated per row.
            var mostrarDescricaoInscricaoClientes = db.ConfGeral.MostrarDescricaoInscricaoClientes.Bool();

            // The city join uses DefaultIfEmpty, so an inscription with no matching city row still
            // appears. Only active rows of the given client are kept. With the flag on, Inscricao
            // "123" and Descricao "Loja" give "123 - Loja - " followed by city, address, number
            // and complement; an empty Descricao drops its segment.
            var lista = from ins in db.TAB_ClientesInscricoes
                        from cid in db.TAB_Cidades.Where(x => x.Cod == ins.CodCidades).DefaultIfEmpty()

                        where ins.CodClientes == codClientes
                        && ins.Inativo == false
                        select new { ins.Cod, Descricao = ins.Inscricao + (mostrarDescricaoInscricaoClientes && ins.Descricao != "" ? " - " + ins.Descricao : "") + " - " + cid.Descricao + " - " + ins.Endereco + " - " + ins.EnderecoNumero + " - " + ins.EnderecoComplemento };
            ////////Monta o combobox//////////
            Jalritor.Util.UI.RadComboBoxHelper<TAB_ProdutosGrupos>
                .MontaComboBox(radComboBox, lista.ToList(),
                x => x.Cod,
                y => y.Descricao, primeiraLinhaEmBranco, mostraCheckBox);
        }



    }
}
