/*
 * An error body whose details field is a single string, unlike ErroResponse.
 */
namespace Jalritor.Integracoes.Bancos.Bradesco.Model
{
   public class ErroResponseBoleto
    {
        public string codigo { get; set; }
        public string mensagem { get; set; }
        public string details { get; set; }
    }
}
