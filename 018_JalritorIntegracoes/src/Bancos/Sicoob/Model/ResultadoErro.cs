/*
 * Shapes an error result as a nested status object holding a message string and a code string.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    public class ResultadoErro
    {
        public Status status { get; set; }
    }

    public class Status
    {
        public string mensagem { get; set; }
        public string codigo { get; set; }
    }
}
