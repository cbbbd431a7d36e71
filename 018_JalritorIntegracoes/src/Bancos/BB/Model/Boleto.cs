using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.BB.Model
{
    /// <summary>
    /// Late-interest setting; tipo picks whether porcentagem or valor applies.
    /// </summary>
    public class JurosMora
    {
        public int tipo { get; set; }
        public decimal porcentagem { get; set; }
        public decimal valor { get; set; }
    }

    public class Error
    {
        public List<Erro> erros { get; set; }
    }

    /// <summary>
    /// One error of the API's answer; the registration answers with codigo and mensagem, the
    /// lookup with codigoMensagem and textoMensagem.
    /// </summary>
    public class Erro
    {
        public string codigo { get; set; }
        public string mensagem { get; set; }
        public string codigoMensagem { get; set; }
        public string textoMensagem { get; set; }
    }
}
