using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    /// <summary>
    /// Classe que manipula o objeto para solicitaÃ§Ã£o de URL
    /// </summary>
    class ConsultarProdutoGrupoResponse
    {
        /// <summary>
        /// Result flag; when it is false the errors list holds the details and the data list may be
        /// empty.
        /// </summary>
        public bool sucesso { get; set; }
        public List<object> erros { get; set; }
        public List<ConsultarDadosGrupoResponse> dados { get; set; }
    }
    /// <summary>
    /// Classe de dados do resultado
    /// </summary>
    class ConsultarDadosGrupoResponse
    {
        /// <summary>
        /// Codigo do Grupo
        /// </summary>
        public int id { get; set; }

        /// <summary>
        /// Descricao do Grupo
        /// </summary>
        public string descricao { get; set; }

        /// <summary>
        /// Status do Grupo
        /// </summary>
        public bool ativo { get; set; }

        /// <summary>
        /// Descricao do Icone do Grupo
        /// -> burger
        /// </summary>
        public string icone { get; set; }

        /// <summary>
        /// Descricao da rota do Grupo
        /// </summary>
        public string rota { get; set; }

        /// <summary>
        /// Numero da ordenacao do Grupo
        /// </summary>
        public int ordem { get; set; }
    }
}
