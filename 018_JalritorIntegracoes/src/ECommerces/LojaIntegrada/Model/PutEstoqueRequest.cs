/*
 * Body built by Estoque.Put. gerenciado and both situation fields depend on whether the restock
 * time is zero.
 */
namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class PutEstoqueRequest
    {
        public bool gerenciado { get; set; }
        public int situacao_em_estoque { get; set; }
        public int situacao_sem_estoque { get; set; }
        public int quantidade { get; set; }
    }
}
