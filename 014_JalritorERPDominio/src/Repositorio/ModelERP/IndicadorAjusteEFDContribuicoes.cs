/*
 * Marks an adjustment as a reduction (0) or an increase (1), stored in a byte.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum IndicadorAjusteEFDContribuicoes : byte
    {
        [Description("Redução")]
        Reducao = 0,

        [Description("Acréscimo")]
        Acrescimo = 1
    }
}
