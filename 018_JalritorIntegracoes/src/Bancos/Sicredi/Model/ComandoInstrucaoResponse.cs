/*
 * Shape that Cancelar uses to read the instruction endpoint's reply.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.Model
{
    class ComandoInstrucaoResponse
    {
        public string codigo { get; set; }

        public string mensagem { get; set; }

        public string parametro { get; set; }
    }
}
