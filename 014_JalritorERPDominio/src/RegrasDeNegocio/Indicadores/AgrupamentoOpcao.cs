/*
 * Two grouping options, Top at 1 and percentage share at 2, with no member at 0.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum AgrupamentoOpcao
    {
        [Description("Top")]
        Top = 1,
        [Description("Representatividade(%)")]
        Representatividade = 2
    }
}
