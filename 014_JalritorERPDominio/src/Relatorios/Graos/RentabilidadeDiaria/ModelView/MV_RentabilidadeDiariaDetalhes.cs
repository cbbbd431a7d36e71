/*
 * Carries one movement line for the daily profitability report: its date, document, client,
 * quantity, value per sack and total, plus the product, operation nature, product group and grain
 * type codes.
 */
using System;
using Jalritor.Util;
using Jalritor.Util.Report;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.RentabilidadeDiaria.ModelView
{
    /// <summary>
    /// Marked serializable so instances can be written out by serializers that require this
    /// attribute.
    /// </summary>
    [Serializable]
    public class MV_RentabilidadeDiariaDetalhes
    {
        public int Cod { get; set; }
        public string Tipo { get; set; }
        public string TipoMovimento { get; set; }
        public DateTime? Data { get; set; }
        public string Documento { get; set; }
        public string Cliente { get; set; }
        public decimal Quantidade { get; set; }
        public decimal ValorSaca { get; set; }
        /// <summary>
        /// Set on its own; nothing here computes it from Quantidade and ValorSaca.
        /// </summary>
        public decimal ValorTotal { get; set; }
        public int CodProdutos { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public int CodProdutosGrupos { get; set; }
        public int CodCulturasTiposGrao { get; set; }
    }
}
