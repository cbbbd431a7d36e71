/*
 * Gives a filter parameter's data type: alphanumeric (1), integer (2), or amount (3).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoCampoFiltrosParametros
    {
        [Description("Alfanumérico")]
        Alfanumerico = 1,
        [Description("Inteiro")]
        Inteiro = 2,
        [Description("Valor")]
        Valor = 3,
    }
}
