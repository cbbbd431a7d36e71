/*
 * Holds filter values for product associations: nullable product, client and company codes, plus
 * the associated-product code and barcode as text.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Associacoes.Entidades
{
    public class FiltrosAssociacoes
    {
        public FiltrosAssociacoes()
        {
        }

        public int? CodProdutos { get; set; }
        public int? CodClientes { get; set; }
        public int? CodEmpresas { get; set; }
        public string CodProdutosAssociar { get; set; }
        public string CodigoBarras { get; set; }
    }
}
