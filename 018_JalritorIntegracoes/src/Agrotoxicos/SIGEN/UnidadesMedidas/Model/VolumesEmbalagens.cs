/*
 * Deserialization model for the packaging-volume lookup: a wrapper list of measures, each with a
 * unit code, abbreviation, id, unit value and description.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.UnidadesMedidas.Model
{
    class VolumesEmbalagens
    {
        public List<Agrotoxicomedida> agrotoxicoMedida { get; set; }
    }

    class Agrotoxicomedida
    {
        public int cdUnidadeMedida { get; set; }
        public string sgUnidadeMedida { get; set; }
        public int idAgrotoxicoMedida { get; set; }
        public float nrValorUnitario { get; set; }
        public string dsDescricao { get; set; }
    }
}
