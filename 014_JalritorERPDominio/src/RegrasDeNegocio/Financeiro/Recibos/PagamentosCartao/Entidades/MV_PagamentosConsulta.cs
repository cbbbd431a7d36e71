/*
 * Read-side shape of a card payment for listing and lookup. It carries the row key Cod, the brand
 * name in Bandeira and a FormaPix flag, none of which the recording model has. It has no
 * conversion method, so it is filled by whatever query projects into it.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Recibos.PagamentosCartao.Entidades
{
    public class MV_PagamentosConsulta
    {
        public Int32 Cod { get; set; }
        public Int32 CodEmpresas { get; set; }
        public Int32 CodClientes { get; set; }
        public Int32 CodBandeirasCartao { get; set; }
        public Int32 CodUsuarios { get; set; }
        public Byte Sequencia { get; set; }
        public string Bandeira { get; set; }
        public String IDTransacaoCartao { get; set; }
        public string CodigoFinalizacaoTransacaoCartao { get; set; }
        public Byte ParcelaCartao { get; set; }
        public Byte TotalParcelasCartao { get; set; }
        public Decimal ValorTotalParcelamento { get; set; }
        public String DescricaoTipoCartao { get; set; }
        public Byte Tipo { get; set; }
        public DateTime DataVencimento { get; set; }
        public Decimal Valor { get; set; }
        /// <summary>
        /// Unlike the recording model, the TEF and POS flags here are plain bools, so a source
        /// value of null must be turned into false when this model is filled.
        /// </summary>
        public bool TransacaoTEF { get; set; }
        public bool TransacaoPOS { get; set; }
        public String NSUCartao { get; set; }
        public String TEFRedeAdquirente { get; set; }
        public String TEFHoraTransacao { get; set; }
        /// <summary>
        /// Nullable, so payments without a TEF transaction can show no date.
        /// </summary>
        public DateTime? TEFDataTransacao { get; set; }
        public string TEFComprovanteCartaoCliente { get; set; }
        public string TEFComprovanteCartaoEstabelecimento { get; set; }
        /// <summary>
        /// Tells Pix payments apart from card payments in the same list.
        /// </summary>
        public bool FormaPix { get; set; }
        public bool TEFConfirmado { get; set; }
    }
}
