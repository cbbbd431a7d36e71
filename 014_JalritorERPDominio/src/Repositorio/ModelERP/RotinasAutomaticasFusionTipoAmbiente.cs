/*
 * Chooses the environment an integration routine targets: production (1) or homologation (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum RotinasAutomaticasFusionTipoAmbiente
    {
        [Description("Produção")]
        Producao = 1,
        [Description("Homologação")]
        Homologacao = 2
    }
}
