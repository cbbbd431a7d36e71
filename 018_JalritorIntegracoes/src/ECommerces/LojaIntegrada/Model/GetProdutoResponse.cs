/*
 * Shape of a paged product list reply. MetaResponse holds the paging fields that GetPedidoResponse
 * also uses. Each ObjectProduto carries identifiers, descriptive fields and string arrays for
 * categorias, variacoes, filhos and grades.
 */
namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    public class GetProdutoResponse
    {
        public MetaResponse meta { get; set; }

        public ObjectProduto[] objects { get; set; }
    }

    public class ObjectProduto
    {
        public string apelido { get; set; }

        public bool ativo { get; set; }

        public bool bloqueado { get; set; }

        public string[] categorias { get; set; }

        public string descricao_completa { get; set; }

        public string gtin { get; set; }

        public int id { get; set; }

        /// <summary>
        /// Nullable, so a product without an external id deserializes to null instead of zero.
        /// </summary>
        public int? id_externo { get; set; }
        public string mpn { get; set; }

        public string ncm { get; set; }

        public string nome { get; set; }

        public bool removido { get; set; }

        public string resource_uri { get; set; }
        public string seo { get; set; }

        public string sku { get; set; }

        public string tipo { get; set; }

        public string url { get; set; }

        public string url_video_youtube { get; set; }

        public string[] variacoes { get; set; }

        public string[] filhos { get; set; }

        public string[] grades { get; set; }
    }

    /// <summary>
    /// Paging block shared by the order and product list replies; limit, offset and total_count are
    /// ints, while next and previous are strings.
    /// </summary>
    public class MetaResponse
    {
        public int limit { get; set; }
        public string next { get; set; }
        public int offset { get; set; }
        public string previous { get; set; }
        public int total_count { get; set; }
    }
}
