/*
 * View model for one price of a kit item, copied by GravarProdutosKitPrecos; Edit selects updating
 * the row found by Cod.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Precos.Entidades
{
    public class MV_ProdutosKitPrecos
    {
        public MV_ProdutosKitPrecos()
        {
        }

        public int Cod { get; set; }
        public int CodProdutosKit { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public string ProdutosPrecosTipos { get; set; }
        public decimal Preco { get; set; }
        public bool Edit { get; set; }
    }
}
