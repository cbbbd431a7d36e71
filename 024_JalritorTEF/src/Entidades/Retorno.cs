/*
 * Result of a sale handed to the caller. Venda copies card, network and installment data from the
 * parsed response into it, the receipt vias come from the Impressao base, and VendaConfirmada sets
 * TEFConfirmado.
 */
using System;

namespace Jalritor.TEF.Entidades
{
    public class Retorno : Impressao
    {
        /// <summary>
        /// Número de Seqüência Único (NSU)
        /// </summary>
        public string NSUCartao { get; set; }
        public string CodigoFinalizacaoTransacaoCartao { get; set; }
        public string IDTransacaoCartao { get; set; }
        public string RedeArquirente { get; set; }
        public string CodigoBandeira { get; set; }
        public int QuantidadeParcelas { get; set; }
        public DateTime DataTransacao {get;set;}
        public Enumerados.TipoCartao TipoCartao { get; set; }
        /// <summary>
        /// True only when ConfirmacaoVenda returned true, that is, once the status file for the CNF
        /// request appeared. False when the operator declined the retry prompt.
        /// </summary>
        public bool TEFConfirmado { get; set; }
    }
}
