/*
 * Counts one per invoice product, one per unit, or one per package. For example, a line of 10
 * units in 2 packages gives 1, 10 or 2.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoCalculoQuantidade
    {
        [Description("Uma por produto da nota")]
        Por_produto_nota = 1,
        [Description("Uma por QTD. de produtos da nota")]
        Por_quantidade_produto_nota = 2,
        [Description("Uma por embalagem do produto da nota")]
        Por_quantidade_produto_embalagem = 3
    }
}
