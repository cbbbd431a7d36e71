/*
 * Holds a list of occurrences, each with a code, message and complement string; the list stays
 * null until assigned.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Banrisul.Model
{
    public class ErrorResponse
    {
        public List<Ocorrencia> ocorrencias { get; set; }

        public class Ocorrencia
        {
            public string codigo { get; set; }
            public string mensagem { get; set; }
            public string complemento { get; set; }
        }
    }
}
