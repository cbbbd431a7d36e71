/*
 * Entity for one payment line of a note, with a nullable link to the note and many optional fields
 * for amount, bank, card, gift voucher and TEF transaction data. Almost every column is nullable,
 * so readers must check for null before using any field.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public class TAB_NotasFormasPagamento
    {
        public int Cod { get; set; }
        /// <summary>
        /// Nullable, so a payment line can exist with no note linked, and the navigation property
        /// below is then empty.
        /// </summary>
        public Nullable<int> CodNotas { get; set; }
        public Nullable<System.DateTime> Data { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public string ObservacaoFinanceiraParcela { get; set; }
        public Nullable<byte> Tipo { get; set; }
        public Nullable<decimal> Valor { get; set; }
        public Nullable<int> CodBancos { get; set; }
        public Nullable<int> CreditoCodFinanceiroTitulos { get; set; }
        public Nullable<int> CodBandeirasCartao { get; set; }
        public Nullable<int> CodValesPresente { get; set; }
        public string IDTransacaoCartao { get; set; }
        public Nullable<byte> TotalParcelasCartao { get; set; }
        /// <summary>
        /// Nullable booleans give three states, so null differs from false for each of these TEF
        /// and POS flags.
        /// </summary>
        public Nullable<bool> TransacaoTEF { get; set; }
        public Nullable<bool> TransacaoPOS { get; set; }
        public Nullable<bool> TEFCancelado { get; set; }
        public Nullable<bool> TEFConfirmado { get; set; }
        public string NSUCartao { get; set; }
        public string CodigoFinalizacaoTransacaoCartao { get; set; }
        public string TEFRedeAdquirente { get; set; }        
        /// <summary>
        /// Transaction date and time are stored separately, with the time as a string.
        /// </summary>
        public Nullable<System.DateTime> TEFDataTransacao { get; set; }
        public string TEFHoraTransacao { get; set; }                     
    
        public virtual TAB_Notas TAB_Notas { get; set; }
        /// <summary>
        /// Only the integer key is carried here, with no navigation property.
        /// </summary>
        public Nullable<int> CodCondicoesPagamentos { get; set; }
    }
}
