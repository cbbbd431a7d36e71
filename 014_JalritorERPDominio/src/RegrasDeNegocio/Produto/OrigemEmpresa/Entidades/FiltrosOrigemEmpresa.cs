/*
 * Filter for the origin per company query; a CodProdutos of zero or less selects every product.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.OrigemEmpresa.Entidades
{
    public class FiltrosOrigemEmpresa
    {
        public FiltrosOrigemEmpresa() { }

        public int CodProdutos { get; set; }
    }
}
