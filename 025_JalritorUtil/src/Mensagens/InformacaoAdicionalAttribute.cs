using System;
using System.Reflection;

namespace Jalritor.Util.Mensagens
{
    /// <summary>
    /// Extra text for an enum option, shown to the user as a tooltip beside the option's
    /// description (for example the formula a tax option applies).
    /// </summary>
    [AttributeUsage(AttributeTargets.Field, AllowMultiple = false)]
    public class InformacaoAdicionalAttribute : Attribute
    {
        public string InformacaoAdicional { get; private set; }

        public InformacaoAdicionalAttribute(string informacaoAdicional)
        {
            InformacaoAdicional = informacaoAdicional;
        }

        /// <summary>
        /// The extra text of an enum value, or an empty string when the value has none.
        /// </summary>
        public static string ObterInformacaoAdicional(Enum enumerado)
        {
            // Every name of the value is looked at, as a value can stand under more than one name.
            foreach (var campo in enumerado.GetType().GetFields(BindingFlags.Public | BindingFlags.Static))
            {
                if (!Equals(campo.GetValue(null), enumerado)) continue;

                var atributo = (InformacaoAdicionalAttribute)GetCustomAttribute(campo, typeof(InformacaoAdicionalAttribute));
                if (atributo != null) return atributo.InformacaoAdicional;
            }

            return string.Empty;
        }
    }
}
