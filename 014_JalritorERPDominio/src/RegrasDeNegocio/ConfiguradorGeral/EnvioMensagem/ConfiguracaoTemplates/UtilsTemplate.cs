/*
 * Matches {{name}} placeholders in a template body against an ordered list of component values,
 * either to check that their counts agree or to substitute them.
 */
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates
{
    public static class UtilsTemplate
    {

        /// <summary>
        /// The check counts placeholder occurrences, not distinct names, so "{{1}} e {{1}}" needs
        /// two components.
        /// </summary>
        public static void Validar(string exemplo, List<string> componentes)
        {
            var variaveis = RetornaVariaveisExemplo(exemplo);
            if (variaveis.Count() != componentes.Count())
                throw new RegraDeNegocioException("O número de componentes adicionados é diferente do número de variáveis utilizadas no exemplo.");
        }

        public static string MontaMensagem(string exemplo, List<string> componentes)
        {
            var variaveis = RetornaVariaveisExemplo(exemplo);
            // On a count mismatch, the body is returned unchanged instead of failing.
            if (variaveis.Count() != componentes.Count())
                return exemplo;
            
            for (int i = 0; i < variaveis.Count; i++)
            {
                // Replace swaps every occurrence, so body "{{1}} {{2}}" with components ["A", "B"]
                // gives "A B". A repeated name is fully replaced by its first value.
                exemplo = exemplo.Replace("{{" + variaveis[i] + "}}", componentes[i]);
            }
            return exemplo;
        }
        
        
        private static List<string> RetornaVariaveisExemplo(string exemplo)
        {
            // Empty braces {{}} do not match, and the captured text excludes the braces.
            string pattern = @"\{\{([^}]+)\}\}";

            Regex regex = new Regex(pattern);

            MatchCollection matches = regex.Matches(exemplo);

            List<string> resultado = new List<string>();

            foreach (Match match in matches)
            {
                resultado.Add(match.Groups[1].Value);
            }
            return resultado;
        }
    }
}
