/*
 * Helpers for the SIDAGO integration. TratarMotivos joins message strings one per line, and
 * RetornaParametros builds a new dictionary holding the usuario and chave values taken from a
 * ConfiguracoesSIDAGO.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Agrotoxicos.SIDAGO.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Text;

namespace Jalritor.Integracoes.Agrotoxicos.SIDAGO
{
    internal class SIDAGOHelper
    {
        internal static string TratarMotivos(List<string> messages)
        {
            StringBuilder sb = new StringBuilder();
            foreach (string str in messages)
            {
                // AppendLine ends every message with a line break, so two messages give two
                // terminated lines and an empty list gives an empty string.
                sb.AppendLine(str);
            }

            return sb.ToString();
        }

        internal static Dictionary<string, object> RetornaParametros(ConfiguracoesSIDAGO configuracoes)
        {
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("usuario", configuracoes.Usuario);
            parameters.Add("chave", configuracoes.Chave);


            return parameters;
        }
    }
}
