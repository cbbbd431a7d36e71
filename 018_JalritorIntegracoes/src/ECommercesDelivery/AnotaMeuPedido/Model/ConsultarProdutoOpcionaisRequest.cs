namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    /// <summary>
    /// Classe que manipula o objeto para solicitaÃ§Ã£o de URL
    /// </summary>
    internal class ConsultarProdutoOpcionaisRequest
    {
        /// <summary>
        /// Starts with the search object already built, so cod_sinc can be set directly.
        /// </summary>
        public ConsultarProdutoOpcionaisRequest()
        {
            this.pesquisa = new ConsultarProdutoOpcionaisRequestPesquisa();
        }

        /// <summary>
        /// Token de autenticaÃ§Ã£o da loja
        /// </summary>
        public string chave_api { get; set; }

        /// <summary>
        /// Objeto para pesquisar no resultado
        /// </summary>
        public ConsultarProdutoOpcionaisRequestPesquisa pesquisa { get; set; }
    }

    /// <summary>
    /// Classe de pesquisas no resultado
    /// </summary>
    internal class ConsultarProdutoOpcionaisRequestPesquisa
    {
        /// <summary>
        /// Codigo de sincronizaÃ§Ã£o do Integrado
        /// </summary>
        public string cod_sinc { get; set; }
    }
}
