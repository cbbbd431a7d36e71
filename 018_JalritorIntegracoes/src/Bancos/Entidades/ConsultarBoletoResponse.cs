/*
 * Carries the values read back for one boleto as plain properties. Liquidacao is the only member
 * with an initializer and starts as true, so a response that never sets it still reads true; unset
 * dates read as DateTime.MinValue.
 */
using System;

namespace Jalritor.Integracoes.Bancos.Entidades
{
    public class ConsultarBoletoResponse
    {
        public string Cliente { get; set; }
        public string NossoNumero { get; set; }
        public Decimal Valor { get; set; }
        public Decimal ValorAtual { get; set; }
        public Decimal Juro { get; set; }
        public Decimal Multa { get; set; }
        public Decimal Desconto { get; set; }
        public Boolean Liquidacao { get; set; } = true;
        public DateTime DataPagamentoBoleto { get; set; }
        public DateTime DataPagamento { get; set; }
        public DateTime DataTarifa { get; set; }
        public DateTime DataVencimento { get; set; }
        public string TipoRetorno { get; set; }
        public Decimal Tarifa { get; set; }
    }
}
