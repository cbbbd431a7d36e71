namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    /// <summary>
    /// Classe que manipula o objeto para solicitaÃ§Ã£o de URL
    /// </summary>
    class ConsultarProdutoRequest
    {
        /// <summary>
        /// Starts with the search object already built, so its filters can be set directly.
        /// </summary>
        public ConsultarProdutoRequest()
        {
            this.pesquisa = new ConsultarProdutoRequestPesquisa();
        }

        /// <summary>
        /// Token de autenticaÃ§Ã£o da loja
        /// </summary>
        public string chave_api { get; set; }

        /// <summary>
        /// Objeto para pesquisar no resultado
        /// </summary>
        public ConsultarProdutoRequestPesquisa pesquisa { get; set; }
    }

    /// <summary>
    /// Classe de pesquisas no resultado
    /// </summary>
    class ConsultarProdutoRequestPesquisa
    {
        /// <summary>
        /// DescriÃ§Ã£o do Produto
        /// </summary>
        public string descricao { get; set; }

        public string rota { get; set; }

        /// <summary>
        /// Codigo de sincronizaÃ§Ã£o do Integrado
        /// </summary>
        public string subgrupo_cod_sinc { get; set; }
    }
}
