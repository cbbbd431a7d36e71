/*
 * Separates removed documents (0, the default value) from normal ones (1).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum StatusDocumento
    {
        [Description("Removidos")]
        Removidos = 0,
        [Description("Normal")]
        Normal = 1
    }
}
