using System;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    /// <summary>
    /// Classe que manipula o objeto para solicitaÃ§Ã£o de URL
    /// </summary>
    class ConsultarPedidoRequest
    {
        /// <summary>
        /// Starts with the search object already built, so callers can set its filters directly.
        /// </summary>
        public ConsultarPedidoRequest()
        {
            this.pesquisa = new ConsultarPedidoRequestPesquisa();
        }

        /// <summary>
        /// Token de autenticaÃ§Ã£o da loja
        /// </summary>
        public string chave_api { get; set; }

        /// <summary>
        /// Objeto para pesquisar no resultado
        /// </summary>
        public ConsultarPedidoRequestPesquisa pesquisa { get; set; }
    }

    /// <summary>
    /// Classe de pesquisas no resultado
    /// </summary>
    class ConsultarPedidoRequestPesquisa
    {
        /// <summary>
        /// Aguardando
        /// Aprovado
        /// Iniciado
        /// Saiu Para Entrega
        /// Cancelado Pelo Polo
        /// Pronto Para retirar
        /// Finalizado
        /// </summary>
        public string status { get; set; }

        /// <summary>
        /// Data
        /// Perido(30 Dias)
        /// </summary>
        public DateTime data_inicial { get; set; }

        /// <summary>
        /// Data
        /// Perido(30 Dias)
        /// </summary>
        public DateTime data_final { get; set; }
    }
}
