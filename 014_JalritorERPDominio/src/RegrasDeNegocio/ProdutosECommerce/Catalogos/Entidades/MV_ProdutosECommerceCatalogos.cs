/*
 * Input for GravarCatalogos. A Cod above zero selects an update, and CodProdutosGradeTipo may be
 * null.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Catalogos.Entidades
{
    public class MV_ProdutosECommerceCatalogos
    {
        public int Cod { get; set; }
        public int CodProdutosECommerce { get; set; }
        public int? CodProdutosGradeTipo { get; set; }
        public string CodigoCatalogoIntegracao { get; set; }

    }
}
