/*
 * Shape of a single product reply, plus the two image types nested in it.
 * LojaIntegradaHelper.RetornaCodigoIntegracaoItem deserializes a GET reply into ProdutoResponse
 * and reads only its id. Imagem_Principal and Imagem declare the same members; the first types
 * imagem_principal and the second types the items of the imagens list.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class ProdutoResponse
    {
        public int altura { get; set; }
        public string apelido { get; set; }
        public bool ativo { get; set; }
        public bool bloqueado { get; set; }
        public List<string> categorias { get; set; }
        /// <summary>
        /// Unlike the nullable dates in the order reply, these are plain DateTime.
        /// </summary>
        public DateTime data_criacao { get; set; }
        public DateTime data_modificacao { get; set; }
        public string descricao_completa { get; set; }
        public bool destaque { get; set; }
        public List<string> filhos { get; set; }
        public List<string> grades { get; set; }
        public string gtin { get; set; }
        public int id { get; set; }
        /// <summary>
        /// Nullable, matching the int? id_externo of the other product models.
        /// </summary>
        public int? id_externo { get; set; }
        public Imagem_Principal imagem_principal { get; set; }
        public List<Imagem> imagens { get; set; }
        public int largura { get; set; }
        public string marca { get; set; }
        public string mpn { get; set; }
        public string ncm { get; set; }
        public string nome { get; set; }
        public string pai { get; set; }
        public decimal peso { get; set; }
        public int profundidade { get; set; }
        public bool removido { get; set; }
        public string resource_uri { get; set; }
        public string seo { get; set; }
        public string sku { get; set; }
        public string tipo { get; set; }
        public string url { get; set; }
        public string url_video_youtube { get; set; }
        public bool usado { get; set; }
        public List<string> variacoes { get; set; }
    }

    internal class Imagem_Principal
    {
        public string caminho { get; set; }
        public string grande { get; set; }
        public string icone { get; set; }
        public int id { get; set; }
        /// <summary>
        /// id_anymarket, mime and posicao are typed as object, so their JSON type is not fixed
        /// here.
        /// </summary>
        public object id_anymarket { get; set; }
        public int imagem_id { get; set; }
        public string media { get; set; }
        public object mime { get; set; }
        public string pequena { get; set; }
        public object posicao { get; set; }
        public bool principal { get; set; }
        public string produto { get; set; }
        public string resource_uri { get; set; }
    }

    /// <summary>
    /// This Model.Imagem shares its simple name with the Metodos.Imagem class. Code in the Metodos
    /// namespace resolves the bare name to that class, so this one must be qualified there.
    /// </summary>
    internal class Imagem
    {
        public string caminho { get; set; }
        public string grande { get; set; }
        public string icone { get; set; }
        public int id { get; set; }
        public object id_anymarket { get; set; }
        public int imagem_id { get; set; }
        public string media { get; set; }
        public object mime { get; set; }
        public string pequena { get; set; }
        public object posicao { get; set; }
        public bool principal { get; set; }
        public string produto { get; set; }
        public string resource_uri { get; set; }
    }
}
