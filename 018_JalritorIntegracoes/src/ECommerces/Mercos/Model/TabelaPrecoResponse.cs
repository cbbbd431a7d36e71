/*
 * Price table listed by Mercos; ultima_alteracao lets MercosHelper.Get page through results.
 */
namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class TabelaPrecoResponse
    {
        public int id { get; set; }
        public string nome { get; set; }
        public string ultima_alteracao { get; set; }
        public bool excluido { get; set; }
    }
}
