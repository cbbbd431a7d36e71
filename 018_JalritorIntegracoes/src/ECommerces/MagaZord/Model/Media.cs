/*
 * Request and response shapes for store media. Media describes an uploaded file by its kind,
 * platform and media type. MediaRelation carries a list of media ids, and MediaPostResponse and
 * MediaGetResponse read back created or listed media with their ids and file names.
 */
namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    #region Request

    sealed class Media
    {
        /// <summary>
        /// Explicit values start at 1, so an unset Tipo, Plataforma or TipoMidia field keeps the
        /// default 0, which matches no member.
        /// </summary>
        public enum Tipo
        {
            Produto = 1,
            Categoria = 2,
            Marca = 3,
            Loja = 4,
            Banner = 5,
            Derivacao = 6,
            TemplateMarketplace = 7,
            TemplateProduto = 8,
            Blog = 9,
            TemplateEmail = 10,
            Avatar = 11,
            Logo = 12,
        }

        public enum Plataforma
        {
            Todas = 1,
            Desktop = 2,
            Mobile = 3
        }

        public enum TipoMidia
        {
            Imagem = 1,
            Documento = 2,
            Gif360 = 3
        }

        public Tipo tipo { get; set; } 
        public Plataforma plataforma { get; set; }
        public TipoMidia tipoMidia { get; set; }
        public string midiaFile { get; set; }
        public string nomeArquivo { get; set; }
    }

    class MediaRelation
    {
        /// <summary>
        /// Integer ids, while both response types return id as a string, so a returned id must be
        /// parsed before it can go into this list.
        /// </summary>
        public System.Collections.Generic.List<int> midiaId { get; set; }
    }

    #endregion

    #region Response

    sealed class MediaPostResponse
    {
        public string status { get; set; }
        public Data data { get; set; }

        public class Data
        {
            /// <summary>
            /// Text id of the created media together with its stored file name, path and alt text.
            /// </summary>
            public string id { get; set; }
            public string nomeArquivo { get; set; }
            public string path { get; set; }
            public string alt { get; set; }
        }
    }

    class MediaGetResponse
    {
        public string status { get; set; }
        public Data data { get; set; }

        public class Data
        {
            public System.Collections.Generic.List<Items> items { get; set; }
        }

        public class Items
        {
            public string id { get; set; }
            public string nomeArquivo { get; set; }
        }
    }

    #endregion
}
