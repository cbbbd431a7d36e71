/*
 * Classifies an activity link as predecessor, value 0, or successor, value 1; both values are
 * written out explicitly.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Vinculos.Entidades
{
    public enum TipoAssociacao
    {
        [Description("Antecessora")]
        Antecessora = 0,
        [Description("Sucessora")]
        Sucessora= 1,
    }

}
