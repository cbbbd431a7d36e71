/*
 * Mirrors TipoAjusteICMS member for member for ICMS-ST. Because they are separate types, a value
 * of one cannot be assigned to the other without a cast.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoAjusteICMSST
    {
        [Description("OutrosDebitos")]
        OutrosDebitos = 1,
        [Description("EstornoCreditos")]
        EstornoCreditos = 2,
        [Description("OutrosCreditos")]
        OutrosCreditos = 3,
        [Description("EstornoDebitos")]
        EstornoDebitos = 4
    }
}
