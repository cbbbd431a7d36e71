/*
 * Transfer of a value from a wallet to a destination bank account.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    public class Transferencia
    {
        public int IDCarteira { get; set; }
        public int IDContaBancariaDestino { get; set; }
        public decimal Valor { get; set; }
        public Cliente Cliente { get; set; }
        /// <summary>
        /// The intermediary id and receipt link have internal setters, so only code in this
        /// assembly can fill them.
        /// </summary>
        public int IDIntermediadorPagamento { get; internal set; }
        public string LinkReciboIntermediadorPagamento { get; internal set; }
    }
}
