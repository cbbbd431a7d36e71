/*
 * Sicoob reply to a movement request, holding the request code used to look it up later.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    class SolicitacaoMovimentacaoResponse
    {
        public ResultadoSolicitacaoMovimentacaoResponse resultado { get; set; }
    }

    class ResultadoSolicitacaoMovimentacaoResponse
    {
        public int codigoSolicitacao { get; set; }
    }
}
