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
}
