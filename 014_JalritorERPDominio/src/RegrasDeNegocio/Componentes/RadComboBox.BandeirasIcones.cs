/*
 * Fills Telerik combo boxes for this partial RadComboBox class. It covers card brands read through
 * the class's db context, with optional active, integrator and company filters and brand images.
 * It also covers values of an enum that pass a module check, a fixed five-level star rating list,
 * and product grades. Each method fills only the combo it receives.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Telerik.Web.UI;

using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    #region Preenche Combobox

    public partial class RadComboBox
    {
        public void MontaComboBoxBandeirasCartao(Telerik.Web.UI.RadComboBox comboBox, bool primeiraLinhaEmBranco = false, bool mostraCheckBox = false, bool mostraImagem = true, bool mostrarSomenteSemIntegrador = false, bool filtrarSomenteBandeirasAtivas = true, List<int> codEmpresas = null)
        {
            // With filtrarSomenteBandeirasAtivas false the test is Ativo > 0, so any positive
            // Ativo passes, but rows with Ativo 0 or below are still left out.
            var listBandeirasCartao = from band in db.TAB_BandeirasCartao
                                      where
                                         (filtrarSomenteBandeirasAtivas ? band.Ativo == 1 : band.Ativo > 0)
                                         &&
                                         (mostrarSomenteSemIntegrador ? band.TipoIntegrador == (int)TipoIntegrador.Nenhum : true)
                                      select new
                                      {
                                          Cod = band.Cod,
                                          Descricao = band.Descricao,
                                      };

            if (codEmpresas != null && codEmpresas.Any())
            {
                // This is a left join through DefaultIfEmpty. A brand with no company links gets a
                // null emp and is kept. A linked brand is kept once for each link whose company is
                // in codEmpresas. For example, a brand linked to companies 1 and 2, with
                // codEmpresas {1, 2}, yields two rows. A brand linked only to companies outside
                // the list is dropped.
                listBandeirasCartao = (from band in listBandeirasCartao
                                       from emp in db.TAB_BandeirasCartaoEmpresas.Where(x => x.CodBandeirasCartao == band.Cod).DefaultIfEmpty()
                                       where emp.CodEmpresas == null || codEmpresas.Contains(emp.CodEmpresas ?? 0)
                                       select new
                                       {
                                           Cod = band.Cod,
                                           Descricao = band.Descricao,
                                       });
            }

            // Ordering comes after the optional join so both query shapes are sorted by
            // description.
            listBandeirasCartao = listBandeirasCartao.OrderBy(x => x.Descricao);

            RadComboBoxHelper<TAB_BandeirasCartao>.MontaComboBox(comboBox, listBandeirasCartao.ToList<object>(), x => x.Cod, y => y.Descricao, primeiraLinhaEmBranco, mostraCheckBox);

            if (mostraImagem)
            {
                foreach (RadComboBoxItem item in comboBox.Items)
                {
                    // The image is looked up from the item text, which is the brand description.
                    // This loop must therefore run after the combo is filled.
                    item.ImageUrl = CartaoCreditoHelper.RetornaURLImagemBandeiraCartao(item.Text);
                }
            }
        }

        /// <summary>
        /// Lists the values of enum T whose module is active, labelled with the enum description.
        /// The cast (int)(object)item unboxes, so it only works for enums whose underlying type is
        /// int.
        /// </summary>
        public void MontaComboBoxEnumeradoModuloAtivo<T>(Telerik.Web.UI.RadComboBox comboBox, bool branco = false, bool mostraCheckBox = false) where T : Enum
        {
            comboBox.Items.Clear();

            var listaModuloAtivo = Enum.GetValues(typeof(T)).Cast<T>().Where(x => new ModuloAtivo(null).VerificaModuloAtivo(x));

            var lista = listaModuloAtivo.Select(item => new { Cod = (int)(object)item, Descricao = EnumHelper.RetornaDescricaoDoEnumerado(item, true) }).ToList();

            RadComboBoxHelper.MontaComboBox(comboBox, lista, branco, "Cod", "Descricao", mostraCheckBox);
        }

        /// <summary>
        /// item1 to item5 are the CSS classes for the five star positions. The label is singular
        /// for one star, giving "1 estrela", and plural otherwise.
        /// </summary>
        private void PopulaListaItens(ref List<EstruturaItemIcone> itens, string item1, string item2, string item3, string item4, string item5, int quantidade)
        {
            itens.Add(new EstruturaItemIcone
            {
                Item1 = item1,
                Item2 = item2,
                Item3 = item3,
                Item4 = item4,
                Item5 = item5,
                ValorSelecao = quantidade.ToString() + (quantidade == 1 ? " estrela" : " estrelas"),
                Quantidade = quantidade
            });
        }

        public void MontaComboIcones(Telerik.Web.UI.RadComboBox comboBox, bool checkbox = false, bool branco = false)
        {
            var itens = new List<EstruturaItemIcone>();

            // Filled yellow star class. Row n uses it for the first n positions and uses the
            // outline class from item2 for the rest.
            var item1 = "fas fa-star text-yellow text-contrast span-radcombobox-controle ";
            var item2 = "fa-regular fa-star text-contrast span-radcombobox-controle ";

            PopulaListaItens(ref itens, item1, item2, item2, item2, item2, 1);
            PopulaListaItens(ref itens, item1, item1, item2, item2, item2, 2);
            PopulaListaItens(ref itens, item1, item1, item1, item2, item2, 3);
            PopulaListaItens(ref itens, item1, item1, item1, item1, item2, 4);
            PopulaListaItens(ref itens, item1, item1, item1, item1, item1, 5);

            // bool.ToString gives "True" or "False", and that string is passed to the client
            // script as its third argument.
            comboBox.OnClientLoad = "function(sender, args) { MontaClasseComboIcones(sender, 'x','" + checkbox.ToString() + "'); }";

            // The selected value is the star count (1 to 5), and the visible text is the "n
            // estrela(s)" label.
            comboBox.DataValueField = nameof(EstruturaItemIcone.Quantidade);
            comboBox.DataTextField = nameof(EstruturaItemIcone.ValorSelecao);
            comboBox.DataSource = itens;
            comboBox.DataBind();

            comboBox.CheckBoxes = checkbox;
            // In checkbox mode the combo starts with nothing selected and shows every checked text
            // in the input. Otherwise the first row is selected.
            if (checkbox)
            {
                comboBox.Text = string.Empty;
                comboBox.SelectedIndex = -1;
                comboBox.ClearSelection();
                comboBox.EnableCheckAllItemsCheckBox = true;
                comboBox.Localization.CheckAllString = "Selecionar Todos";
                comboBox.CheckedItemsTexts = RadComboBoxCheckedItemsTexts.DisplayAllInInput;
            }
            else
            {
                comboBox.EnableItemCaching = true;
                comboBox.Filter = RadComboBoxFilter.Contains;
                comboBox.MarkFirstMatch = true;
                comboBox.EnableVirtualScrolling = false;
                comboBox.EnableLoadOnDemand = true;
                comboBox.SelectedIndex = 0;
                // SelectedItem is not null here because five rows were just bound and index 0 was
                // selected. The input then shows "1 estrela".
                comboBox.Text = comboBox.SelectedItem.Text;
            }
        }

        public void MontaComboProdutosGrade(Telerik.Web.UI.RadComboBox drlCodProdutosGrade, bool branco = false)
        {
            // Grades are sorted by description in the query and projected to Cod and Descricao,
            // the field names passed to the helper as strings.
            var dados = db.TAB_ProdutosGrade.OrderBy(grade => grade.Descricao);
            var lista = dados.Select(grade => new { Cod = grade.Cod, Descricao = grade.Descricao });

            RadComboBoxHelper.MontaComboBox(drlCodProdutosGrade, lista.ToList<object>(), branco, "Cod", "Descricao", false);
        }
    }

    #endregion
}
