/*
 * Deserialization model for the crop search: a wrapper list of id and common-name pairs.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Culturas.Model
{
    class Culturas
    {
        public List<Cultura> culturas { get; set; }
    }

    class Cultura
    {
        public int idNomeComumEspecieVegetal { get; set; }
        public string nmComumEspecieVegetal { get; set; }
    }
}
