/*
 * Lists the filter choices for slip status, each with display text in a Description attribute:
 * without a slip, with a slip, or all.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento
{
    public class EnumeradoGuiaRecolhimento
    {
        public enum Situacao
        {
            [Description("Sem Guia")]
            SemGuia,
            [Description("Com Guia")]
            ComGuia,
            [Description("Todos")]
            Todos
        }
    }
}
