/*
 * Holds one output item of a seed production as plain properties: parent and product codes,
 * product, Lote, Safra, unit, packaging and field number.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.Relatorios.ProducoesSementes.ModelView
{
    public class MV_ProducoesSementesItens
    {
        public int CodProducoesSementesItens { get; set; }
        public int CodProducoesSementes { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public string Lote { get; set; }
        public string Safra { get; set; }
        public string UnidadeVenda { get; set; }
        public decimal Quantidade { get; set; }
        public string DescricaoEmbalagem { get; set; }
        /// <summary>
        /// Nullable, unlike Quantidade, so a missing kilogram figure stays null rather than reading
        /// as zero.
        /// </summary>
        public decimal? QuantidadeKiloGrama { get; set; }
        public string NumeroCampo { get; set; }
    }
}
