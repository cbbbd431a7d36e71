/*
 * Binds a RadComboBox to entities of type T, naming the value and text fields with lambdas over T
 * instead of strings. Both overloads follow RadComboBoxHelper's order: clear the control, bind,
 * then add the blank row and apply single-choice or checkbox style.
 */
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using Telerik.Web.UI;
using System.Web.UI.WebControls;
using AjaxControlToolkit;
using System.Linq.Expressions;
using Jalritor.Util.UI;
using Evvavex.Util;

namespace Jalritor.Util.UI
{
    public static class RadComboBoxHelper<T> where T : IEntidade
    {
        /// <summary>
        /// Método para montar um RadComboBox a partir de uma entidade
        /// </summary>
        public static void MontaComboBox(RadComboBox ComboBox, List<T> data, Expression<Func<T, object>> dataValueField, Expression<Func<T, object>> dataTextField, bool primeiraLinhaEmBranco = false, bool mostraCheckBox = false)
        {
            // Clearing first removes items and selection left from an earlier binding.
            RadComboBoxHelper.MontaComboBoxAttibuteStyleClear(ComboBox);

            string campoValue = ReflectionHelper.RecuperaNomeDaPropriedade(dataValueField);
            string campoText = ReflectionHelper.RecuperaNomeDaPropriedade(dataTextField);

            //Vincula objetos no combobox
            ComboBox.DataValueField = campoValue;
            ComboBox.DataTextField = campoText;

            ComboBox.DataSource = data;
            ComboBox.DataBind();

            RadComboBoxHelper.MontaComboBoxAttibuteStyle(ComboBox, primeiraLinhaEmBranco, mostraCheckBox);
        }

        /// <summary>
        /// Same steps as the List&lt;T&gt; overload, but data may be any sequence of objects. The
        /// lambdas still name properties of T, so each element must expose properties with those
        /// names for binding to find them.
        /// </summary>
        public static void MontaComboBox(RadComboBox ComboBox, IEnumerable<object> data, Expression<Func<T, object>> dataValueField, Expression<Func<T, object>> dataTextField, bool primeiraLinhaEmBranco = false, bool mostraCheckBox = false)
        {
            RadComboBoxHelper.MontaComboBoxAttibuteStyleClear(ComboBox);

            string campoValue = ReflectionHelper.RecuperaNomeDaPropriedade(dataValueField);
            string campoText = ReflectionHelper.RecuperaNomeDaPropriedade(dataTextField);

            //Vincula objetos no combobox
            ComboBox.DataValueField = campoValue;
            ComboBox.DataTextField = campoText;

            ComboBox.DataSource = data;
            ComboBox.DataBind();

            RadComboBoxHelper.MontaComboBoxAttibuteStyle(ComboBox, primeiraLinhaEmBranco, mostraCheckBox);
        }
    }
}
