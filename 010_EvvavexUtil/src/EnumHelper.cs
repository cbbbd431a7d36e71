using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Reflection;

namespace Evvavex.Util
{
    public static class EnumHelper
    {
        /// <summary>
        /// Fetch the description for a given enum.
        /// </summary>
        /// <param name="valEnum">The enum whose Description you wish to fetch.</param>
        /// <param name="descriptionAttribute">If true, Description Attribute is used, otherwise ToString is used. 
        /// Defaults to true unless a Description attribute is not found and then use the ToString.</param>
        /// <returns></returns>
        public static string RetornaDescricaoDoEnumerado(this Enum valEnum, bool descriptionAttribute = true)
        {
            string result = string.Empty;
            // Values with no declared member, such as combined flags or casts like (MyEnum)99,
            // return the empty string rather than their numeric text.
            if (valEnum != null && Enum.IsDefined(valEnum.GetType(), valEnum))
            { 
                if (descriptionAttribute)
                {                    
                    var type = valEnum.GetType();
                    var memInfo = type.GetField(valEnum.ToString()).GetCustomAttributes(typeof(DescriptionAttribute), false);
                    var attrib = memInfo.FirstOrDefault() as DescriptionAttribute;
                    if (attrib != null)
                        return attrib.Description;
                }
                return valEnum.ToString();
            }
            return result;
        }

        /// <summary>
        /// The description of a value held as object (a nullable enum, an enum or its number) read
        /// as a member of tipoEnum; null gives the empty string.
        /// </summary>
        public static string RetornaDescricaoDoEnumerado(object valor, Type tipoEnum, bool descriptionAttribute)
        {
            if (valor == null) return string.Empty;
            return RetornaDescricaoDoEnumerado((Enum)Enum.ToObject(tipoEnum, valor), descriptionAttribute);
        }

        /// <summary>
        /// Gets the description for a given enum value, using the Parameterized descriptionAttribute attribute.
        /// </summary>
        /// <typeparam name="TEnum"></typeparam>
        /// <typeparam name="TAttribute"></typeparam>
        /// <param name="valEnum"></param>
        /// <returns></returns>
        /// <remarks>
        /// The Description attribute can choose a different attribute type to get the Description value.
        /// </remarks>
        public static string RetornaDescricaoDoEnumerado<TEnum, TAttribute>(TEnum valEnum)
            where TEnum : Enum
            where TAttribute : Attribute
        {            
            string result = string.Empty;
            if (valEnum != null && Enum.IsDefined(valEnum.GetType(), valEnum))
            {
                var type = valEnum.GetType();
                var memInfo = type.GetField(valEnum.ToString()).GetCustomAttributes
                    (typeof(TAttribute), false);
                var attrib = memInfo.FirstOrDefault() as TAttribute;
                if (attrib != null)
                {
                    // Description is preferred over Name; if neither property exists, the
                    // attribute's own ToString is returned. A non-string property yields null.
                    var propInfo = typeof(TAttribute).GetProperty("Description") ??
                                   typeof(TAttribute).GetProperty("Name");
                    return propInfo != null ? propInfo.GetValue(attrib) as string : attrib.ToString();
                }
                return valEnum.ToString();
            }
            return result;
        }

        public static int RetornaIdDoEnumerado<T>(this T enumValue) where T : struct, Enum
        {
            return Convert.ToInt32(enumValue);        
        }

        /// <summary>
        /// The member's number, for a value given as an enum, its name or its number.
        /// </summary>
        public static int RetornaIdDoEnumeradoInt(object valor, Type tipoEnum)
        {
            if (valor is string texto)
                return Convert.ToInt32(Enum.Parse(tipoEnum, texto, true));
            return Convert.ToInt32(Enum.ToObject(tipoEnum, valor));
        }

        /// <summary>
        /// The text the member is written as in XML (its XmlEnum name, as in the schema classes
        /// where member item1 is written "1"), or its name when it has none.
        /// </summary>
        public static string RetornaXmlAttributeDoEnumerado(object valor, Type tipoEnum)
        {
            object membro = valor is string texto ? Enum.Parse(tipoEnum, texto, true) : Enum.ToObject(tipoEnum, valor);
            string nome = Enum.GetName(tipoEnum, membro);
            if (nome == null)
                return membro.ToString();
            var atributo = tipoEnum.GetField(nome).GetCustomAttributes(typeof(System.Xml.Serialization.XmlEnumAttribute), false)
                .OfType<System.Xml.Serialization.XmlEnumAttribute>().FirstOrDefault();
            return atributo?.Name ?? nome;
        }

        public static T RetornaEnum<T>(this int valEnum) where T : struct, Enum
        {
            // No range check is done: numbers with no matching member still produce a value of T.
            return (T)Enum.ToObject(typeof(T), valEnum);
        }

        public static T RetornaEnum<T>(this string valEnum) where T : struct, Enum
        {
            // IsDefined matches names case-sensitively, so the ignore-case flag on the following
            // Parse only matters for the exact match already found.
            if (Enum.IsDefined(typeof(T), valEnum))
            {
                return (T)Enum.Parse(typeof(T), valEnum, true);
            }
            // Verifica a lista de descrições
            string[] names = Enum.GetNames(typeof(T));
            foreach(string name in names)
            {
                T t = (T)Enum.Parse(typeof(T), name, false);
                // A name that was not defined but matches a Description attribute, ignoring case,
                // resolves to that member, so text from RetornaListaDoEnumerado values
                // round-trips.
                if (valEnum.Equals(RetornaDescricaoDoEnumerado((Enum)t, true), StringComparison.OrdinalIgnoreCase))
                {
                    return t;
                }
            }
            // Se chegou até aqui então lança exceção de Parse
            return (T)Enum.Parse(typeof(T),valEnum);
        }
        

        public static IDictionary<string, string> RetornaListaDoEnumerado<T>(bool descriptionAttribute = true) where T : Enum
        {
            IDictionary<string, string> dict = new Dictionary<string, string>();
            
            foreach(string key in Enum.GetNames(typeof(T)))
            {
                Enum val = (Enum)Enum.Parse(typeof(T), key);
                string value = RetornaDescricaoDoEnumerado(val, descriptionAttribute);
                // Add throws ArgumentException on a duplicate key; keys here are member names, so
                // aliases that share a value still get separate entries.
                dict.Add(key, value);
            }
            return dict;
        }

        public static IDictionary<int, string> RetornaListaDoEnumeradoValores<T>(bool descriptionAttribute = true) where T : Enum
        {
            IDictionary<int, string> dict = new Dictionary<int, string>();

            foreach (Enum val in Enum.GetValues(typeof(T)))
            {
                // Aliases sharing one value throw on Add here, and Convert.ToInt32 overflows for
                // uint or long members above int.MaxValue.
                int key = Convert.ToInt32(val);
                string value = RetornaDescricaoDoEnumerado(val, descriptionAttribute);
                dict.Add(key, value);
            }
            return dict;
        }

        /// <summary>
        /// Retorna o Maior valor inteiro de um enumerado
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <returns></returns>
        public static int RetornaValorMaximo<T>() where T : struct, Enum
        {
            // Cast<int> unboxes each value, so this only works when the enum's underlying type is
            // int; other underlying types throw InvalidCastException. An enum with no members
            // makes Max throw InvalidOperationException.
            return Enum.GetValues(typeof(T)).Cast<int>().Max();
        }

        /// <summary>
        /// Get the Attribute of Type T for the enum
        /// </summary>
        /// <typeparam name="T">The type of attribute you want to retrieve</typeparam>
        /// <param name="enumVal">the enum value</param>
        /// <returns>attribute of type T</returns>
        public static T GetAttributeOfType<T>(this Enum enumVal) where T : System.Attribute
        {
            Type type = enumVal.GetType();
            var memInfo = type.GetMember(enumVal.ToString());
            // memInfo[0] assumes the value is a declared member; an undefined value gives an empty
            // array and an IndexOutOfRangeException.
            object[] attributes = memInfo[0].GetCustomAttributes(typeof(T), false);
            return (attributes.Length > 0) ? (T)attributes[0] : null;
        }

    }
}
