/*
 * Types an ICMS adjustment with the same four kinds and numbers 1 to 4 as TipoAjusteApuracao, but
 * its labels repeat the member names.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoAjusteICMS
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
