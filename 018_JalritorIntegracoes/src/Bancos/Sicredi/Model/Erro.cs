/*
 * Error body whose fields Sicredi.Boleto joins into exception messages.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.Model
{
    class Erro
    {
        public string codigo { get; set; }
        public string mensagem { get; set; }
        public string parametro { get; set; }
    }
}
