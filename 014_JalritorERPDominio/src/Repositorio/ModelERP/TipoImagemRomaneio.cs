/*
 * Marks whether a romaneio image was taken on arrival or on departure.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoImagemRomaneio
    {
        [Description("Chegada")]
        Chegada = 1,
        [Description("Saida")]
        Saida = 2
    }
}
