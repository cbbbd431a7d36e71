/*
 * Selects PIS or COFINS. The byte backing type limits any added value to 0–255.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoPISCOFINS: byte
    {
        [Description("PIS")]
        PIS = 1,
        [Description("COFINS")]
        COFINS = 2,
    }
}
