/*
 * Holds one product's data for inventory work as plain properties: code, description, tax fields,
 * stock, unit and average cost.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario.Entidades
{
    public class ProdutoInventario
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        /// <summary>
        /// CST and Aliquota are nullable, so either may be absent, while EstoqueAtual and
        /// CustoMedio default to 0.
        /// </summary>
        public int? CST { get; set; }
        public string NCM { get; set; }
        public decimal? Aliquota { get; set; }
        public decimal EstoqueAtual { get; set; }
        public int CalculaCustoFifo { get; set; }
        public int CodClientes { get; set; }
        public string UN { get; set; }
        public decimal CustoMedio { get; set; }
        public string TipoEstoqueDescricao { get; set; }
    }
}
