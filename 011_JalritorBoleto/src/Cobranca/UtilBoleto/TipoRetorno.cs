/*
 * Two kinds of return: Liquidacao, the zero default, and Movimentacao.
 */
using Jalritor.Boleto.Cobranca;
using Jalritor.Boleto.Cobranca.Entidades;

namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    public enum TipoRetorno
    {
        Liquidacao,
        Movimentacao
    }
}
