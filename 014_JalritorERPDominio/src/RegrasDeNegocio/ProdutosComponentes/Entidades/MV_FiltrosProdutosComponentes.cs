/*
 * Filter for component queries: Origem picks which module ConsultarProdutosComponentes calls, and
 * the other fields are passed through to it.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Entidades
{
    public class MV_FiltrosProdutosComponentes
    {
        public int CodEmpresas { get; set; }
        public int CodItens { get; set; }
        public int CodProdutos { get; set; }
        public Enumerados.Origem Origem { get; set; }
        public string Produto { get; set; }
    }
}
