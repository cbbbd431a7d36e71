/*
 * View model for one product association; GravarAssociacoes copies its codes, multiplier, divisor
 * and barcode field by field onto a TAB_ProdutosFornecedoresAssociar entity.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Associacoes.Entidades
{
    public class MV_Associacoes
    {
        public int Cod { get; set; }
        public int? CodProdutos { get; set; }
        public int? CodClientes { get; set; }
        public int? CodEmpresas { get; set; }
        public string ClientesDescricao { get; set; }
        public string EmpresasDescricao { get; set; }
        public string CodProdutosAssociar { get; set; }
        public decimal? Multiplicador { get; set; }
        public string CodigoBarras { get; set; }
        public decimal? Divisor { get; set; }
        /// <summary>
        /// When true, GravarAssociacoes loads the existing row by Cod and marks it modified; when
        /// false it adds a new row.
        /// </summary>
        public bool Editar { get; set; }

        public MV_Associacoes()
        {
        }
    }
}
