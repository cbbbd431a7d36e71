/*
 * Sicoob slip error body, with the same shape as ErroResponse but its own types.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    public class ErroResponseBoleto
    {
        public List<Mensagen> mensagens { get; set; }
    }

    public class Mensagen
    {
        public string mensagem { get; set; }
        public string codigo { get; set; }
    }
}
