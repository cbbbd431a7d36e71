/*
 * Selects a provider's environment: not used (0, the default), homologation (1), or production
 * (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoAmbienteProvedor
    {
        [Description("Não Utiliza")]
        NaoUtiliza = 0,

        [Description("Homologação")]
        Homologacao = 1,

        [Description("Produção")]
        Producao = 2
    }
}
