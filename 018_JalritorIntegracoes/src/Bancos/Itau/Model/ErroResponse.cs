/*
 * Shape of an Itaú error body read by ErrosHelper. It holds a code, messages under both mensagem
 * and message, and per-field errors with field, message and value.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Itau.Model
{
    class ErroResponse
    {
        public string codigo { get; set; }
        public string mensagem { get; set; }
        public string message { get; set; }
        public List<Erros> campos { get; set; }
    }

    class Erros
    {
        public string campo { get; set; }
        public string mensagem { get; set; }
        public string valor { get; set; }
    }
}
