/*
 * Reply parsed by Estoque.Put after each stock update. Besides echoing the settings, it reports
 * reserved and available quantities alongside quantidade.
 */
namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class PutEstoqueResponse
    {
        public bool gerenciado { get; set; }
        public int id { get; set; }
        public string produto { get; set; }
        public int quantidade { get; set; }
        public int quantidade_reservada { get; set; }
        public int quantidade_disponivel { get; set; }
        public string resource_uri { get; set; }
        public int situacao_em_estoque { get; set; }
        public int situacao_sem_estoque { get; set; }
    }
}
