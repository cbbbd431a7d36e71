/*
 * Binds a list of entities to a radio list. The value and text fields come from selector
 * expressions, which are turned by ReflectionHelper into the strings that DataValueField and
 * DataTextField expect.
 */
using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace Jalritor.Util.UI
{
	public static class RadioButtonHelper<T>
		where T : IEntidade
	{
		public static void CarregaDados(RadioButtonList radioButtonList, List<T> data, System.Linq.Expressions.Expression<Func<T, Object>> dataValueField, System.Linq.Expressions.Expression<Func<T, Object>> dataTextField)
		{
			string propValueField = Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<T>(dataValueField);
			string propTextField = Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<T>(dataTextField);

			radioButtonList.DataValueField = propValueField;
			radioButtonList.DataTextField = propTextField;


			radioButtonList.DataSource = data;
			radioButtonList.DataBind();

		}
	}
}
