// Members of TAB_ProdutosGrupos that the store's categories read when they follow the product groups
// (RegrasDeNegocio/ECommerce/Categorias); the map leaves them to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGrupos
    {
        public string Nivel { get; set; }
        public int NivelPosicao { get; set; }
    }
}
