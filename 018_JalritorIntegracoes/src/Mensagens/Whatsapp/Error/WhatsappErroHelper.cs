/*
 * Builds a readable message for a WhatsApp error from a numeric error code and a subcode. Both
 * codes are turned into enum members, and their TituloErro titles and descriptions are joined into
 * one block of text.
 */
using Evvavex.Util;
using System;
using System.Reflection;
using System.Text;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Error
{
    public static class WhatsappErroHelper
    {
        /// <summary>
        /// With titles T and S and descriptions D and E, the result is the line "Erro: T.", then
        /// the line "S" closed by the bare AppendLine, then "Descrição Erro: D", and last "E" with
        /// no trailing newline.
        /// </summary>
        public static string RetornaDescricaoErro(int codErro, int codSubErro)
        {
            StringBuilder descricaoErro = new StringBuilder();

            try
            {
                CodigosErros erro = EnumHelper.RetornaEnum<CodigosErros>(codErro);
                SubCodigosErros subErro = EnumHelper.RetornaEnum<SubCodigosErros>(codSubErro);

                string tituloErro = RetornaTituloErro(erro);
                string tituloSubErro = RetornaTituloErro(subErro);
                string descErro = EnumHelper.RetornaDescricaoDoEnumerado(erro, true);
                string descSubErro = EnumHelper.RetornaDescricaoDoEnumerado(subErro, true);

                // The subcode title is added only when the main title is present, and the
                // descriptions below follow the same rule.
                if (!string.IsNullOrWhiteSpace(tituloErro))
                {
                    descricaoErro.AppendLine("Erro: " + tituloErro + ".");

                    if (!string.IsNullOrWhiteSpace(tituloSubErro))
                        descricaoErro.Append(tituloSubErro);
                }

                if (!string.IsNullOrWhiteSpace(descErro))
                {
                    descricaoErro.AppendLine();
                    descricaoErro.AppendLine("Descrição Erro: " + descErro);

                    if (!string.IsNullOrWhiteSpace(descSubErro))
                        descricaoErro.Append(descSubErro);
                }

                return descricaoErro.ToString();
            }
            catch (Exception)
            {
                // If any step throws, the text appended so far is returned instead of the
                // exception.
                return descricaoErro.ToString();
            }
        }

        private static string RetornaTituloErro<T>(T enumerado) where T : Enum
        {
            FieldInfo fi = enumerado.GetType().GetField(enumerado.ToString());
            if (fi == null) return "";

            var atributo = fi.GetCustomAttribute(typeof(TituloErro), false) as TituloErro;

            return atributo.Titulo;
        }
    }
}
