using System;
using System.Reflection;

namespace Jalritor.NF_e.UtilNFe
{
    /// <summary>
    /// Brings a tag group built with the 4.00 layout classes into the 3.10 layout class of the same
    /// name, so the 3.10 generators use the same tax rules as the 4.00 ones.
    /// </summary>
    internal static class Leiaute310
    {
        private const string Namespace310 = "Jalritor.NF_e.Schemas.leiauteNFe_v3_10.";

        /// <summary>
        /// Copies every property the 3.10 class also has (text as is, enum values by name); fields that
        /// exist only in 4.00 (FCP, ST retido efetivo) are left out. Null gives null.
        /// </summary>
        public static object Converter(object grupo400)
        {
            if (grupo400 == null) return null;

            var tipo400 = grupo400.GetType();
            var tipo310 = tipo400.Assembly.GetType(Namespace310 + tipo400.Name, true);
            var grupo310 = Activator.CreateInstance(tipo310);

            foreach (var prop400 in tipo400.GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                var prop310 = tipo310.GetProperty(prop400.Name);
                var valor = prop400.GetValue(grupo400, null);
                if (prop310 == null || valor == null) continue;

                if (prop310.PropertyType.IsEnum)
                    valor = Enum.Parse(prop310.PropertyType, valor.ToString());

                prop310.SetValue(grupo310, valor, null);
            }

            return grupo310;
        }
    }
}
