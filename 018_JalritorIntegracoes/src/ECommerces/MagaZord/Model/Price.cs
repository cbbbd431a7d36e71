using Jalritor.Integracoes.ECommerces.Entidades;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    #region Entidades

    class Price
    {
        public string produto { get; set; } //Código do produto na Magazord
        /// <summary>
        /// Price table code in the store.
        /// </summary>
        public int tabelaPreco { get; set; } //Código da tabela preco
        public decimal precoAntigo { get; set; }
        public decimal precoVenda { get; set; }
        /// <summary>
        /// Whole-number percentage; fractions cannot be sent.
        /// </summary>
        public int percentualDesconto { get; set; }
    }

    #endregion
}
