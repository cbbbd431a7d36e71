/*
 * Detailed vehicle types, from mopeds and motorcycles through cars and buses to trailers, trucks
 * and tractor units, with Portuguese display labels. The values are not contiguous; numbers such
 * as 9 and 12 are unused.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoVeiculoDetalhes
    {
        [Description("Ciclomoto")]
        Ciclomoto = 2,
        [Description("Motoneta")]
        Motoneta = 3,
        [Description("Motociclo")]
        Motociclo = 4,
        [Description("Triciclo")]
        Triciclo = 5,
        /// <summary>
        /// Some identifiers keep accented letters, such as Automóvel, so parsing unaccented text by
        /// name will not match them.
        /// </summary>
        [Description("Automóvel")]
        Automóvel = 6,
        [Description("Microônibus")]
        Microônibus = 7,
        [Description("Ônibus")]
        Onibus = 8,
        [Description("Reboque")]
        Reboque = 10,
        [Description("Semireboque")]
        Semireboque = 11,
        [Description("Camioneta")]
        Camioneta = 13,
        [Description("Caminhão")]
        Caminhão = 14,
        [Description("C.Trator")]
        C_Trator = 17,
        [Description("ESP/Ônibus")]
        ESP_Onibus = 22,
        [Description("Misto/Cam")]
        Misto_Cam = 23,
        [Description("Carga/Cam")]
        Carga_Cam = 24
    }
}
