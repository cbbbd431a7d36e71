/*
 * Stock shapes: Stock describes one stock movement for a product in a deposito, and StockList
 * reads the per-deposito quantities back with a total.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using System.Collections.Generic;
using static Jalritor.Integracoes.ECommerces.MagaZord.Model.Stock;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    #region Response

    class Stock
    {
        public string produto { get; set; }
        public int deposito { get; set; }
        public int quantidade { get; set; }
        public int tipo { get; set; }
        public int tipoOperacao { get; set; }
        public int origemMovimento { get; set; }
        public int valorMovimento { get; set; }
    }

    class StockList
    {
        public List<ProductStock> data { get; set; }
        public int total { get; set; }
    }

    class ProductStock
    {
        /// <summary>
        /// Nullable, so an absent quantity stays distinct from zero.
        /// </summary>
        public int? quantidadeFisica { get; set; }
        public int deposito { get; set; }
    }

    #endregion
}
