/*
 * Sicoob movement request: client number, movement type, and start and end dates as text.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    class SolicitacaoMovimentacao
    {
        public int numeroCliente { get; set; }
        public int tipoMovimento { get; set; }
        public string dataInicial { get; set; }
        public string dataFinal { get; set; }
    }
}
