/*
 * Filters purchase requests by situation: normal, cancelled, or both, where Ambos (3) stands for
 * either.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum RequisicoesComprasSituacao
    {
        [Description("Normal")]
        Normal = 1,

        [Description("Cancelada")]
        Cancelada = 2,

        [Description("Ambos")]
        Ambos = 3
    }
}
