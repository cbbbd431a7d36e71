// Members of TAB_ProducoesSementesInsumos that the seed production report (Relatorios/ProducoesSementes) reads, written
// from its users; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProducoesSementesInsumos
    {
        /// <summary>The input product (TAB_Produtos).</summary>
        public int? CodProdutos { get; set; }
        /// <summary>The input's unit cost in the production.</summary>
        public decimal? ValorUnitario { get; set; }
    }
}
