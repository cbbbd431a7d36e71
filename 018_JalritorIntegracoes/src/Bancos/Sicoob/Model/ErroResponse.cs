/*
 * Sicoob error body: a list of messages, each with a text and a code.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    public class ErroResponse
    {
        public List<Erro> mensagens { get; set; }
    }

    public class Erro
    {
        public string mensagem { get; set; }
        public string codigo { get; set; }
    }
}
