/*
 * A price paired with the code of the remote price table it belongs to.
 */
using Newtonsoft.Json;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class ProdutoPreco
    {
        
        public string CodigoTabelaIntegracao { get; set; }
        public decimal  Preco { get; set; }


    }
}
