namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    /// <summary>
    /// Classe que manipula o objeto para solicitaÃ§Ã£o de URL
    /// </summary>
    class ConsultarProdutoGrupoRequest
    {
        /// <summary>
        /// Starts with the search object already built, so descricao can be set directly.
        /// </summary>
        public ConsultarProdutoGrupoRequest()
        {
            this.pesquisa = new FiltrosPesquisaGrupo();
        }

        /// <summary>
        /// Token de autenticaÃ§Ã£o da loja
        /// </summary>
        public string chave_api { get; set; }

        /// <summary>
        /// Objeto para pesquisar no resultado
        /// </summary>
        public FiltrosPesquisaGrupo pesquisa { get; set; }
    }

    /// <summary>
    /// Classe de pesquisas no resultado
    /// </summary>
    class FiltrosPesquisaGrupo
    {
        /// <summary>
        /// Nome do Grupo do Produto
        /// </summary>
        public string descricao { get; set; }
    }
}
