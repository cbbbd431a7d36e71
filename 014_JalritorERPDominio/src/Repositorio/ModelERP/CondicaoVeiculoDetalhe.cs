/*
 * Vehicle completion condition: finished, unfinished or semi-finished, numbered 1 to 3 with
 * Descriptions.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // Enumerador de condição dos veículos
    public enum CondicaoVeiculoDetalhe
    {
        [Description("Acabado")]
        Acabado = 1,

        [Description("Inacabado")]
        Inacabado = 2,

        [Description("Semiacabado")]
        Semiacabado = 3
    }
}
