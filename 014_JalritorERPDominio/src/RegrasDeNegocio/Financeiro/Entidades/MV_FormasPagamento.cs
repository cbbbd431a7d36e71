/*
 * Carries one payment form entry, covering cash-like values, cheque, card, boleto, Pix and TEF
 * data, as a flat set of properties. Most fields are strings whose defaults are the literal text
 * "NULL", "0" or "" instead of C# null. Code reading an untouched field therefore gets that text
 * and has to treat "NULL" as the empty case. A handful of int, decimal and bool fields and one
 * entity reference hold typed values instead.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Entidades
{
    public class MV_FormasPagamento
    {
        public int Cod { get; set; }
        /// <summary>
        /// The default here is the four-letter string "NULL", not a null reference, and the same
        /// holds for every property initialised the same way below.
        /// </summary>
        public string ValorChaveTabela { get; set; } = "NULL";
        public string CodUsuarios { get; set; } = "NULL";
        public string Tipo { get; set; } = "0";
        public string Data { get; set; } = "NULL";
        public string Valor { get; set; } = "0";
        public string CodBancos { get; set; } = "0";
        /// <summary>
        /// The cheque fields default to an empty string, not "NULL", so an unset cheque value reads
        /// as "".
        /// </summary>
        public string ChequeBanco { get; set; } = "";
        public string ChequeNumero { get; set; } = "";
        public string ChequeTitular { get; set; } = "";
        public string CodBandeirasCartao { get; set; } = "NULL";
        public string BoletoTaxa { get; set; } = "NULL";
        public string BoletoEmissor { get; set; } = "NULL";
        public string BoletoProtesto { get; set; } = "NULL";
        public string BoletoJuros { get; set; } = "NULL";
        public string BoletoMulta { get; set; } = "NULL";
        public string BoletoRegistro { get; set; } = "NULL";
        public string BoletoCarteira { get; set; } = "NULL";
        public string BoletoAbatimento { get; set; } = "NULL";
        public string CodClientesAvalista { get; set; } = "NULL";
        public string CreditoCodFinanceiroTitulos { get; set; } = "NULL";
        public string CodMeiosPagamentos { get; set; } = "NULL";
        public string CodCondicoesPagamentos { get; set; } = "NULL";
        public string Observacao { get; set; } = "NULL";
        public string TipoCartao { get; set; } = "0";
        public string ParcelaCartao { get; set; } = "0";
        public string TotalParcelasCartao { get; set; } = "0";
        /// <summary>
        /// Unlike the other Cod* strings, which default to "NULL", this one defaults to "0".
        /// </summary>
        public string CodValesPresente { get; set; } = "0";
        public string BoletoLinhaDigitavel { get; set; } = "NULL";
        public string IDTransacaoPix { get; set; } = "NULL";
        public string PixConfirmado { get; set; } = "NULL";
        public string PixCopiaCola { get; set; } = "NULL";
        public string DataExpiracaoPix { get; set; } = "NULL";
        public string NSUCartao { get; set; } = "NULL";
        public string RedeAdquirenteTEF { get; set; } = "NULL";

        public string CodigoFinalizacaoTransacaoCartao { get; set; } = "NULL";
        public string IDTransacaoCartao { get; set; } = "NULL";
        /* TEF */
        public string TEFComprovanteCartaoCliente { get; set; } = "NULL";
        public string TEFComprovanteCartaoEstabelecimento { get; set; } = "NULL";
        public string TEFDataTransacao { get; set; } = "NULL";
        public string TEFHoraTransacao { get; set; } = "NULL";
        /// <summary>
        /// Both TEF flags start false.
        /// </summary>
        public bool TEFConfirmado { get; set; } = false;
        public bool TransacaoTEF { get; set; } = false;

        public bool TransacaoPOS { get; set; } = false;

        /// <summary>
        /// This is the only reference-typed property with no initialiser, so it is null until
        /// assigned.
        /// </summary>
        public AdiantamentosFormaPagamento AdiantamentosFormaPagamento { get; set; }
        /// <summary>
        /// The int and decimal properties from here on have no initialiser and default to 0.
        /// </summary>
        public int TipoCheque { get; set; }
        public decimal ValorTotalParcelamento { get; set; }
        public int ConhecimentoTransporteEntrada { get; set; }

        public string ObservacaoFinanceiraParcela { get; set; } = "NULL";
        /// <summary>
        /// These two codes are nullable, so unlike the string fields an unset value is a real null.
        /// </summary>
        public int? CodPedidosFormasPagamento { get; set; }
        public int? CodPreVendaFormasPagamento { get; set; }

        public int TipoPosTransacao { get; set; }

        public int CodNotas { get; set; }
    }
}
