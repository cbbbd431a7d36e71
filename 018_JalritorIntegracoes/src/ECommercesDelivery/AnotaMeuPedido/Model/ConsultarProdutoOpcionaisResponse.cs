using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    /// <summary>
    /// Classe que manipula o objeto para solicitaÃ§Ã£o de URL
    /// </summary>
    internal class ConsultarProdutoOpcionaisResponse
    {
        /// <summary>
        /// Result flag; the errors list explains the failure when this is false.
        /// </summary>
        public bool sucesso { get; set; }
        public List<object> erros { get; set; }
        public List<DadosProdutoOpcionais> dados { get; set; }
    }

    /// <summary>
    /// Classe de dados do opcional
    /// </summary>
    internal class DadosProdutoOpcionais
    {
        /// <summary>
        /// The items list is created up front so code reading it does not see null when the
        /// response has no items.
        /// </summary>
        public DadosProdutoOpcionais()
        {
            this.itens = new List<ItensProdutoOpcionais>();
        }

        /// <summary>
        /// Retorno de itens do produto opcional
        /// </summary>
        public List<ItensProdutoOpcionais> itens { get; set; }
    }

    /// <summary>
    /// Classe de itens do produto opcional
    /// </summary>
    internal class ItensProdutoOpcionais
    {
        /// <summary>
        /// Codigo de sincronizaÃ§Ã£o do item no integrado
        /// </summary>
        public string cod_sinc { get; set; }

        /// <summary>
        /// DescriÃ§Ã£o do opcional no integrado
        /// </summary>
        public string descricao { get; set; }
    }
}
