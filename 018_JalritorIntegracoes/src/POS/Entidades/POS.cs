/*
 * Data carriers for the POS card-payment integrations: a transaction result, a device
 * configuration, and the request parameters that the provider classes read and sometimes write
 * back. ParametrosSolicitarPagamento is handed to PedidoDireto, CriarTransacao,
 * VerificaStatusTransacao and VincularPDVMaquininha, and each keeps a reference to it.
 * VerificaStatusTransacao writes TipoCartao and Parcelas back into it, and
 * PedidoDireto.CancelaPedidosPendentes overwrites OrderId, so callers see those changes after the
 * call. RetornaParametrosPagamentosPendentes splits a request with several pending items into one
 * parameter object per item.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.POS.Entidades
{
    public class RetornoTransacaoPOS
    {
        public string NSUCartao { get; set; }
        public string IDTransacao { get; set; }
        public string DataTransacao { get; set; }
        public string OrderIdStone { get; set; }
        public string HoraTransacao { get; set; }
        public string IdentificacaoBandeira { get; set; }
        public decimal ValorPagamento { get; set; }
        public int DiasRecebimento { get; set; }
        public TipoPOS TipoPOS { get; set; }
        public bool Cancelamento { get; set; }
        /// <summary>
        /// The card type defaults to 0 and the number of installments defaults to 0 until a result
        /// is filled in.
        /// </summary>
        public int TipoCartao { get; set; } = 0;
        public int Parcelas { get; set; } = 0;
        public bool DebitoParcelado { get; set; }
        public bool DebitoPreDatado { get; set; }
        public bool OcorreuErro { get; set; } = false;
    }

    public class POSConfiguracao
    {
        public TipoPOS TipoPOS { get; set; }
        public string PrivateKeyStone { get; set; }
        public string NumeroSerial { get; set; }
        public string PDVToken { get; set; }
        public string DeviceToken { get; set; }
        public string MerchantDocumentNumber { get; set; }
    }

    /// <summary>
    /// Both this class and FormaPagamentoPendenteTransacao, the element type of its pending list,
    /// are marked Serializable, so a whole request can go through .NET serialization.
    /// </summary>
    [Serializable]
    public class ParametrosSolicitarPagamento
    {
        public int Index { get; set; } = 0;
        public string NumeroSerial { get; set; }
        public string EmailCliente { get; set; }
        public string NomeCliente { get; set; }
        public string PrivateKey { get; set; }
        public decimal ValorPagamento { get; set; }
        public string TerminalPDV { get; set; }
        public string NomeGrupo { get; set; }
        public TipoPOS TipoPOS { get; set; }
        public TipoParcelamento TipoParcelamento { get; set; }
        public string OrderId { get; set; }
        public int Parcelas { get; set; }
        /// <summary>
        /// The provider classes read 0 as credit. CriarTransacao also reads 1 as debit and 2 as QR
        /// code, while PedidoDireto treats every value other than 0 as debit.
        /// </summary>
        public int TipoCartao { get; set; }
        public bool MostrarDadosTransacao { get; set; }
        public string CodigosFormasExcluir { get; set; }
        public string DescricaoBandeira { get; set; }
        public int DiasRecebimento { get; set; }
        public DateTime DataInicio { get; set; }
        public bool VariasTransacoes { get; set; } = false;
        /// <summary>
        /// Starts as an empty list, so RetornaParametrosPagamentosPendentes returns an empty list
        /// instead of throwing when no items were added.
        /// </summary>
        public List<FormaPagamentoPendenteTransacao> pagamentosPendentes { get; set; } = new List<FormaPagamentoPendenteTransacao>();

        /// <summary>
        /// Se estiver redefinido como true, quer dizer que foi cancelado pelo operador do caixa
        /// </summary>
        public bool Cancelado { get; set; }

        public AcaoPos AcaoPos { get; set; }

        /// <summary>
        /// Filled only on the copies built by RetornaParametrosPagamentosPendentes, where it points
        /// to the same pending-item object as the source list, not to a copy.
        /// </summary>
        public FormaPagamentoPendenteTransacao Pagamento { get; set; }
        //Verifica Status Transação
        public string PDVToken { get; set; }
        /// <summary>
        /// VerificaStatusTransacao sends this token and also searches for it in the response text.
        /// </summary>
        public string TransactionToken { get; set; }
        public string MerchantDocumentNumber { get; set; }
        public string DeviceToken { get; set; }

        /// <summary>
        /// CriarTransacao uses this as the starting method, but replaces it when TipoCartao is 0, 1
        /// or 2.
        /// </summary>
        public VeroBanrisul.MetodoPagamentoVeroBanri MetodoPagamentoVeroBanri { get; set; }

        public bool IntegracaoUtilizaWebhook { get; set; }

        /// <summary>
        /// Projects each pending item into a new parameter object. The order, customer, device,
        /// card type and installment fields are copied from this instance, and the amount comes
        /// from the item's ValorTransacionar. For example, items of 50.00 and 30.00 give two
        /// objects with ValorPagamento 50.00 and 30.00 and the same OrderId. Fields not listed
        /// here, such as PDVToken, TipoParcelamento, MetodoPagamentoVeroBanri and DiasRecebimento,
        /// stay at their defaults on the copies.
        /// </summary>
        public List<ParametrosSolicitarPagamento> RetornaParametrosPagamentosPendentes()
        {
            return pagamentosPendentes.Select(x => new ParametrosSolicitarPagamento()
            {
                NumeroSerial = this.NumeroSerial,
                AcaoPos = this.AcaoPos,
                EmailCliente = this.EmailCliente,
                NomeCliente = this.NomeCliente,
                OrderId = this.OrderId,
                Parcelas = this.Parcelas,
                ValorPagamento = x.ValorTransacionar,
                PrivateKey = this.PrivateKey,
                TerminalPDV = this.TerminalPDV,
                TipoCartao = this.TipoCartao,
                TipoPOS = this.TipoPOS,
                Pagamento = x
            }).ToList();
        }
    }

    [Serializable]
    public class FormaPagamentoPendenteTransacao
    {
        public decimal ValorTransacionar { get; set; }
        public int TipoCartao { get; set; }
        public int CodBandeirasCartao { get; set; }
        public DateTime DataInicio { get; set; }
        public int DiasRecebimento { get; set; }
        public string DescricaoBandeira { get; set; }
        public string CodigosFormas { get; set; }

        public int Parcelas { get; set; }

        /// <summary>
        /// Stored as an int here, unlike the TipoPOS enum properties on the other classes.
        /// </summary>
        public int TipoPOS { get; set; }
    }
}
