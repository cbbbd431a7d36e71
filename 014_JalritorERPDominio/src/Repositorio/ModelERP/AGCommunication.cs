using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary> 
    /// Determina os tipos de provedores utilizados para comunicação.
    /// </summary> 
    public enum TipoProvedorEnvioMensagem
    {
        /// <summary>
        /// Fornecedor do serviço dentro do opensip que presta atendimento para SMS.
        /// </summary>
        [Description("Zenvia")]
        Zenvia = 1
    }

    /// <summary> 
    /// Determina o ambiente que está sendo utilizado no envio de mensagens.
    /// </summary> 
    public enum TipoAmbienteEnvioMensagem
    {
        /// <summary>
        /// Determina que a origem não utiliza o envio.
        /// </summary>
        [Description("Não Utiliza")]
        NaoUtiliza = 0,

        /// <summary>
        /// Determina que a origem esta em homologação.
        /// </summary>
        [Description("Homologação")]
        Homologacao = 1,

        /// <summary>
        /// Determina que a origem esta em produção.
        /// </summary>
        [Description("Produção")]
        Producao = 2
    }
}
