/*
 * Carries the data for one card payment on a receipt and turns it into a new
 * TAB_FinanceiroRecibosPagamentosCartao row through Entidade, which GravaPagamentoCartao calls
 * before it validates and inserts the row. Entidade copies every property by name into the new
 * row, so nothing here is computed or checked.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Recibos.PagamentosCartao.Entidades
{
    /// <summary>
    /// Input model for recording a card payment, built by the caller. It has no Cod, so the row it
    /// produces keeps the default key value.
    /// </summary>
    public class MV_PagamentoCartao
    {
        public Int32 CodEmpresas { get; set; }
        public Int32 CodClientes { get; set; }
        public Int32 CodUsuarios { get; set; }
        public Int32 CodBandeirasCartao { get; set; }
        public Byte Tipo { get; set; }
        public Decimal Valor { get; set; }
        public Decimal ValorPagamento { get; set; }
        public Byte Sequencia { get; set; }
        public DateTime DataVencimento { get; set; }
        /// <summary>
        /// ParcelaCartao and TotalParcelasCartao are bytes, so an instalment count can only be 0 to
        /// 255.
        /// </summary>
        public Byte ParcelaCartao { get; set; }
        public Byte TotalParcelasCartao { get; set; }
        public Decimal ValorTotalParcelamento { get; set; }
        public String IDTransacaoCartao { get; set; }
        public String DescricaoTipoCartao { get; set; }
        public String ObservacaoHistorico { get; set; }
        public String DescricaoBandeira { get; set; }
        /// <summary>
        /// These three flags are nullable and are passed through as given, so null reaches the row
        /// unchanged instead of becoming false.
        /// </summary>
        public bool? TransacaoTEF { get; set; }
        public bool? TransacaoPOS { get; set; }
        public bool? TEFConfirmado { get; set; }
        public string NSUCartao { get; set; }
        public string CodigoFinalizacaoTransacaoCartao { get; set; }
        public String TEFRedeAdquirente { get; set; }
        /// <summary>
        /// TEFDataTransacao is not nullable here, so a payment made without TEF still carries
        /// DateTime.MinValue unless the caller sets it. The query model uses a nullable date for
        /// this field.
        /// </summary>
        public DateTime TEFDataTransacao { get; set; }
        public String TEFHoraTransacao { get; set; }
        public string TEFComprovanteCartaoCliente { get; set; }
        public string TEFComprovanteCartaoEstabelecimento { get; set; }

        /// <summary>
        /// Each call returns a new, detached row. Nothing is added to a context until a caller does
        /// it, and changes made later on this model do not reach a row that was already returned.
        /// </summary>
        public TAB_FinanceiroRecibosPagamentosCartao Entidade()
        {
            return new TAB_FinanceiroRecibosPagamentosCartao()
            {
                CodBandeirasCartao = CodBandeirasCartao,
                CodClientes = CodClientes,
                CodEmpresas = CodEmpresas,
                CodUsuarios = CodUsuarios,
                Tipo = Tipo,
                Valor = Valor,
                ValorPagamento = ValorPagamento,
                Sequencia = Sequencia,
                DataVencimento = DataVencimento,
                TotalParcelasCartao = TotalParcelasCartao,
                ValorTotalParcelamento = ValorTotalParcelamento,
                IDTransacaoCartao = IDTransacaoCartao,
                DescricaoTipoCartao = DescricaoTipoCartao,
                ObservacaoHistorico = ObservacaoHistorico,
                TransacaoTEF = TransacaoTEF,
                TransacaoPOS = TransacaoPOS,
                TEFConfirmado = TEFConfirmado,
                NSUCartao = NSUCartao,
                CodigoFinalizacaoTransacaoCartao = CodigoFinalizacaoTransacaoCartao,
                TEFRedeAdquirente = TEFRedeAdquirente,
                TEFDataTransacao = TEFDataTransacao,
                TEFHoraTransacao = TEFHoraTransacao,
                DescricaoBandeira = DescricaoBandeira,
                ParcelaCartao = ParcelaCartao,
                TEFComprovanteCartaoCliente = TEFComprovanteCartaoCliente,
                TEFComprovanteCartaoEstabelecimento = TEFComprovanteCartaoEstabelecimento
            };
        }
    }
}
