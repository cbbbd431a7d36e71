/*
 * Rates a technology level as low, medium or high, numbered 0 to 2, so ordering by value follows
 * the level.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum NivelTecnologia
    {
        [Description("Baixa")]
        Baixa = 0,
        [Description("Média")]
        Media = 1,
        [Description("Alta")]
        Alta = 2,
    }
}
