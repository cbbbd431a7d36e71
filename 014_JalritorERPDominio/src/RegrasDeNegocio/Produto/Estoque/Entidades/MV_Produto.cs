/*
 * Holds a product's active flag, its lot and grid control settings, its cost calculation mode and
 * its group code.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public class MV_Produto
    {
        public bool? Ativo { get; set; }
        public byte? ControlarLote { get; set; }
        public byte? ControlarGrade { get; set; }
        public byte CalculoCusto { get; set; }
        public int? CodProdutosGrupos { get; set; }
    }
}
