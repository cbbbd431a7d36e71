/*
 * Maps enum members to and from text names declared with the TagMensagem attribute, reading that
 * attribute by reflection in both directions.
 */
using System.Reflection;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags
{
    public static class TagsHelper
    {
        public static string ValorTag<TEnum>(TEnum tag) where TEnum : System.Enum
        {      

            FieldInfo field = tag.GetType().GetField(tag.ToString());
            TagMensagem Tag = field.GetCustomAttribute(typeof(TagMensagem), false) as TagMensagem;


            return Tag.Nome;
        }

        /// <summary>
        /// Compares names with exact, case-sensitive equality. When no member carries a matching
        /// name, default(TTag) is returned, which is the member with value 0 if one exists.
        /// </summary>
        public static TTag RetornaTag<TTag>(this string tagMensagem) where TTag : System.Enum
        {
            foreach (TTag tag in System.Enum.GetValues(typeof(TTag)))
            {
                MemberInfo member = tag.GetType().GetMember(tag.ToString())[0];
                TagMensagem attribute = member.GetCustomAttribute<TagMensagem>();

                if (attribute != null && attribute.Nome == tagMensagem)
                {
                    return tag;
                }                
            }

            return default(TTag);
        }
    }

    public class TagMensagem : System.Attribute
    {
        public TagMensagem(string nome)
        {
            this.Nome = nome;
        }

        public string Nome { get; set; }
    }
}
