/*
 * Filter values for CarregarDados: a code of zero or less, or a blank string, leaves that
 * criterion out of the query.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes
{
    public class FiltrosProdutoVeiculoDetalhes
    {
        

        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public string Lote { get; set; }
        public string Chassi { get; set; }
        public int TipoEstoque { get; set; }

        public FiltrosProdutoVeiculoDetalhes()
        {
        }
    }
}
