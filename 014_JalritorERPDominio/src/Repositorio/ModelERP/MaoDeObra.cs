/*
 * Classes labour as hired (0, the default) or family (1).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum MaoDeObra
    {
        [Description("Contratada")]
        Contratada = 0,

        [Description("Familiar")]
        Familiar = 1,
    }
}
