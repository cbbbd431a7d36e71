/*
 * Map display types: street 1, satellite 2, hybrid 9. The values are not contiguous, so each must
 * keep its written number.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GoogleMaps.Entidades
{
    public enum TipoMapa
    {
        [Description("Rua")]
        Rua = 1,
        [Description("Satélite")]
        Satelite = 2,
        [Description("Híbrido")]
        Hibrido = 9
    }

}
