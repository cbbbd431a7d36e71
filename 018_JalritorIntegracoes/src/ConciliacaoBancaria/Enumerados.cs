/*
 * Environment and bank choices; Producao is 0, so a configuration whose Ambiente is never set
 * counts as production.
 */
using System.ComponentModel;

namespace Jalritor.Integracoes.ConciliacaoBancaria
{
    public class Enumerados
    {
        public enum Ambiente
        {
            Producao = 0,
            Homologacao = 1
        }

        public enum Banco
        {
            [Description("Sicoob")]
            Sicoob = 756,
        }
    }
}
