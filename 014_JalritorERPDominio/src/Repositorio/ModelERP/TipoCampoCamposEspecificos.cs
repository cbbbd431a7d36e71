/*
 * Gives the data type of a custom field: integer, date, list, amount, or alphanumeric. Its numbers
 * differ from those in TipoCampoFiltrosParametros.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoCampoCamposEspecificos
    {
        [Description("Inteiro")]
        Inteiro = 1,
        [Description("Data")]
        Data = 2,
        [Description("Lista")]
        Lista = 3,
        [Description("Valor")]
        Valor = 4,
        [Description("Alfanumérico")]
        Alfanumerico = 5
    }
}
