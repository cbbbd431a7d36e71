using Newtonsoft.Json;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class ProdutoCatalogo
    {
        //Catálogo
        public string CodigoCatalogoIntegracao { get; set; }

        //IMPORTANTE, usado em caso de desassociação, uma vez que nem sempre a integração retorna codigo omnichannel
        public int? CodProdutosGradeTipo { get; set; }
        public decimal Preco { get; set; }
        public decimal Estoque { get; set; }

    }
}
