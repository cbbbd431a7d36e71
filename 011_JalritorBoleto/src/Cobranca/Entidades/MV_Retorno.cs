/*
 * Holds the outcome reported for one boleto: the kind of return, its identifiers, the key dates
 * and the amounts charged, paid and credited. Only DataOcorrencia is nullable; the other dates
 * hold DateTime.MinValue when left unset.
 */
using Jalritor.Boleto.Cobranca.UtilBoleto;
using System;

namespace Jalritor.Boleto.Cobranca.Entidades
{
    public class MV_Retorno
    {
        public TipoRetorno TipoRetorno { get; set; }

        public string TipoRetornoDescricao { get; set; }

        public string Numero { get; set; }

        public string NossoNumero { get; set; }

        public DateTime DataVencimento { get; set; }

        public DateTime? DataOcorrencia { get; set; }

        public DateTime DataCredito { get; set; }

        public DateTime DataTarifa { get; set; }

        public decimal ValorTarifa { get; set; }

        public decimal ValorPago { get; set; }

        public decimal ValorRecebido { get; set; }

        public decimal ValorJuros { get; set; }

        public decimal ValorMulta { get; set; }

        public decimal ValorDesconto { get; set; }

        public int IntermediadorPagamentoIDTransacao { get; set; }
    }
}
