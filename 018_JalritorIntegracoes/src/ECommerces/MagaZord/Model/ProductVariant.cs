using Jalritor.Integracoes.ECommerces.Entidades;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    #region Entidades

    /// <summary>
    /// One variation attribute of a variant, as type id plus value.
    /// </summary>
    class Derivacao
    {
        public int derivacao { get; set; } //Id da derivacao (Ex: tamanho, cor, sabor)
        public string valor { get; set; } //Valor da derivacao (Ex: P, M, G, GG, verde, vermelho, azul, enterrado, diversos e etc)
    }

    #endregion

    #region Response


    /// <summary>
    /// Variants of a product, returned by the "/derivacao" route.
    /// </summary>
    class ProductVariantList
    {
        public List<ProductVariantListItem> data { get; set; }
    }

    class ProductVariantListItem
    {
        public string nome { get; set; }
        /// <summary>
        /// This code is what the rest of the integration stores as the variant's store code.
        /// </summary>
        public string codigo { get; set; } //Código do produto na Magazord
    }
    #endregion

}
