/*
 * Extends an item with the applied rule's code, its percentage and unit discounts, and a message
 * for an item without balance.
 */
namespace Evvavex.RegrasPromocoes.Entidades
{
    public class RegrasRetorno : Itens
    {
        /// <summary>
        /// This int property and the CodRegrasPromocoesItemSemSaldo below hide the base's nullable
        /// ones, so reads through an Itens reference see the base values instead.
        /// </summary>
        public int CodRegrasPromocoes { get; set; }
        public decimal? PercentualDescontoRegraPromocao { get; set; }
        public decimal? ValorDescontoUnitarioRegraPromocao { get; set; }
        public string MensagemItemSemSaldo { get; set; }
        public int? CodRegrasPromocoesItemSemSaldo { get; set; }
    }
}
