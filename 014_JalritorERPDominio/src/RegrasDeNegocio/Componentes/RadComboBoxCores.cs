/*
 * Fills a Telerik RadComboBox with colour entries whose images are small generated swatches, and
 * registers client script that paints the chosen swatch as the input's background. The enum
 * overload turns each enum field into a code, a label and a hex colour read from its attributes,
 * then hands that list to the list overload. The list overload clears the combo, wires the client
 * handlers, adds one item per entry and applies shared styling.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using System.Web.UI;
using System.Web.UI.WebControls;
using Telerik.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public class RadComboBoxCores
    {
        private DataBaseEntities db;

        /// <summary>
        /// A null argument makes the instance create its own DataBaseEntities context.
        /// </summary>
        public RadComboBoxCores(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
        /// <summary>
        /// Monta o COmboBox de Cores onde envia a lista de itens onde salva o codigo e exibe o nome dessa cor e mostra a cor selecionada e
        /// a lista de cores
        /// </summary>
        /// <param name="ComboBox"></param>
        /// <param name="ItensComboBox"></param>
        /// <param name="Branco"></param>
        /// <param name="MostraCheckBox"></param>
        public void MontaComboBoxCores(Telerik.Web.UI.RadComboBox ComboBox, List<RadComboBoxCoresItem> ItensComboBox, bool Branco = false, bool MostraCheckBox = false)
        {
            // Selection and items are both cleared, so a rebuild starts empty rather than
            // appending to earlier entries.
            ComboBox.ClearSelection();
            ComboBox.Items.Clear();

            // These names must match the functions defined in the script below. The load handler
            // shows the initial item's swatch, and the change handler updates it on each
            // selection.
            ComboBox.OnClientSelectedIndexChanged = "MostrarCorAoMudarItemRadComboBox";
            ComboBox.OnClientLoad = "MostrarPrimeiraCorRadComboBox";

            string scriptRadComboMostraCor = string.Empty;
            scriptRadComboMostraCor = "  function MostrarCorAoMudarItemRadComboBox(sender, eventArgs)";
            scriptRadComboMostraCor += " {";
            scriptRadComboMostraCor += "    window.itemSelecionado = eventArgs.get_item().get_imageUrl();";
            scriptRadComboMostraCor += "    var input = sender.get_inputDomElement();";
            scriptRadComboMostraCor += "    input.style = \"background: url('\" + eventArgs.get_item().get_imageUrl() + \"') no-repeat; background-position-y: center\";";
            scriptRadComboMostraCor += "    return '';";
            scriptRadComboMostraCor += " }";
            scriptRadComboMostraCor += " function MostrarPrimeiraCorRadComboBox(sender)";
            scriptRadComboMostraCor += " {";
            scriptRadComboMostraCor += "    var input = sender.get_inputDomElement();";
            // Uses the image of whatever item is selected when the combo loads.
            scriptRadComboMostraCor += "    input.style = \"background: url('\" + sender.get_selectedItem().get_imageUrl() + \"') no-repeat; background-position-y: center; \";}";

            JavaScriptHelper.ExecutaScript(scriptRadComboMostraCor, ComboBox.Page);

            RadComboBoxItem itemCombo;

            foreach (RadComboBoxCoresItem item in ItensComboBox)
            {
                itemCombo = new RadComboBoxItem();
                itemCombo.Value = item.Cod.ToString();
                itemCombo.Text = item.Descricao;
                // Entries without a hex colour get no image, so their background URL stays empty
                // on the client.
                if (!String.IsNullOrEmpty(item.CorHexadecimal))
                {
                    // The 15 by 15 swatch is embedded as a base64 PNG data URI, so it needs no
                    // separate image request.
                    itemCombo.ImageUrl = "data:image/png;base64, " + Util.ImagemHelper.GeraImagemBase64(item.Cor, 15, 15);
                }
                ComboBox.Items.Add(itemCombo);
            }
            ComboBox.Attributes.Add("key", "value");
            RadComboBoxHelper.MontaComboBoxAttibuteStyle(ComboBox, Branco, MostraCheckBox);
        }
        /// <summary>
        /// Recebe o enumerado e Monta o combo de cores que estão no enumerado
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="ComboBox"></param>
        public void MontaComboBoxCoresEnumerado<T>(Telerik.Web.UI.RadComboBox ComboBox) where T : Enum
        {
            ComboBox.Items.Clear();
            var coresList = new List<RadComboBoxCoresItem>();

            foreach (var objEnum in Enum.GetValues(typeof(T)))
            {
                // Each value is mapped back to its declared field by name so that the field's
                // attributes can be read. The description falls back to the field name and the
                // colour to an empty string, so a field with no attributes becomes an item showing
                // its own name and no swatch.
                var enumeradoAtual = typeof(T).GetField(objEnum.ToString());
                var descricaoEnum = (DescriptionAttribute[])enumeradoAtual.GetCustomAttributes(typeof(DescriptionAttribute), false);
                var parametrosEnum = (RadComboBoxCoresParametros[])enumeradoAtual.GetCustomAttributes(typeof(RadComboBoxCoresParametros), false);

                var descricao = descricaoEnum.Length > 0 ? descricaoEnum[0].Description : objEnum.ToString();
                var parametros = parametrosEnum.Length > 0 ? parametrosEnum[0].CorHexadecimal : "";

                // Convert.ToInt32 gives the enum's numeric value, which becomes the item's Value.
                coresList.Add(new RadComboBoxCoresItem { Cod = Convert.ToInt32(objEnum), Descricao = descricao, CorHexadecimal = parametros });
            }
            // Runs on a fresh instance, which creates its own context, with Branco and
            // MostraCheckBox left false.
            new RadComboBoxCores().MontaComboBoxCores(ComboBox, coresList);
        }
    }
}
