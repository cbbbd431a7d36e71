/*
 * Holds only Sim at 1, so the default value 0 has no name.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum RespostaLogica
    {
        [Description("Sim")]
        Sim = 1
    }
}
