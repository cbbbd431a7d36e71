/*
 * Holds the parent product code used as a filter when querying kit items.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos.Entidades
{
    public class FiltrosProdutosKit
    {
        public FiltrosProdutosKit()
        {
        }

        public int CodProdutosPai { get; set; }
    }
}
