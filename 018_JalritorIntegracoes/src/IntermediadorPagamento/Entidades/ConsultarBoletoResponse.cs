/*
 * Data returned by a boleto query: its occurrence type and amounts, how it was paid with interest,
 * fine and discount, the dates involved, and the fee and transaction identifiers. Unset DateTime
 * fields hold DateTime.MinValue.
 */
using System;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    public class ConsultarBoletoResponse
    {
        public TipoDeOcorrencia Ocorrencia { get; set; }
        public string Cliente { get; set; }
        public string NossoNumero { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorRecebido { get; set; }
        public decimal Juro { get; set; }
        public decimal Multa { get; set; }
        public decimal Desconto { get; set; }
        public DateTime DataVencimento { get; set; }
        public DateTime DataPagamento { get; set; }
        public DateTime DataRegistro { get; set; }
        public int IDTransacao { get; set; }
        public int DiasRetencao { get; set; }
        public decimal Tarifa { get; set; }
        public DateTime DataTarifa { get; set; }
    }
}
