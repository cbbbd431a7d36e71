/*
 * Carries one payment line of a sale together with the card data that a TEF operation needs.
 * Confirmacao reads its confirmation fields, and Cancelamento reads its value, NSU, date, time and
 * acquirer.
 */
#region Using
#endregion
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades
{
    public class TransacaoFormasPagamento
    {
        public int CodFormaPagamento { get; set; }
        public bool TransacaoTEF { get; set; }
        /// <summary>
        /// Confirmacao sends a line for confirmation only while this is false.
        /// </summary>
        public bool TEFConfirmado { get; set; }
        public string CodigoFinalizacaoTransacaoCartao { get; set; }
        public string TEFRedeAdquirente { get; set; }
        public int Tipo { get; set; }
        public string NSUCartao { get; set; }
        public string IDTransacaoCartao { get; set; }
        public string TEFDataTransacao { get; set; }
        public string TEFHoraTransacao { get; set; }
        public decimal? Valor { get; set; }
    }
}
