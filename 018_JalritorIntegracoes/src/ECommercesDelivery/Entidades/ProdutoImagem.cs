/*
 * Image of a product or optional, kept as a single path string.
 */
namespace  Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoImagem
    {
        public string CaminhoImagem { get; set; }
    }
}
