/*
 * Cancellation instruction body that Sicredi.Boleto.Cancelar serializes and posts.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.Model
{
    class ComandoInstrucaoPedidoBaixa
    {

        public string agencia { get; set; }

        public string posto { get; set; }

        public string cedente { get; set; }

        public string nossoNumero { get; set; }

        /// <summary>
        /// A fixed, get-only value, so every instance sends the same command.
        /// </summary>
        public string instrucaoComando
        {
            get
            {
                return "PEDIDO_BAIXA";
            }
        }
        /// <summary>
        /// Always null, so no complement accompanies the command.
        /// </summary>
        public object complementoInstrucao
        {
            get
            {
                return null;
            }
        }
    }
}
