/*
 * Deserialization models for the unit lookups: UnidadesMedidas wraps the plain unit list and
 * UnidadesMedidasDosagem wraps the derived dosage units.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.UnidadesMedidas.Model
{
    class UnidadesMedidas
    {
        public List<Unidademedida> UnidadeMedidas { get; set; }
    }

    class Unidademedida
    {
        public int idUnidadeMedida { get; set; }
        public string dsUnidadeMedida { get; set; }
        public string sgUnidadeMedida { get; set; }
    }

    class UnidadesMedidasDosagem
    {
        public List<Unidade> unidades { get; set; }
    }

    class Unidade
    {
        /// <summary>
        /// idUnidadeDerivada becomes the Cod of each dosage unit, and dsGrandeza becomes its
        /// description text.
        /// </summary>
        public int idUnidadeDerivada { get; set; }
        public string sgGrandeza { get; set; }
        public string dsGrandeza { get; set; }
        public int cdUnidadeEmpregada { get; set; }
        public int cdUnidadeAplicacao { get; set; }
    }

}
