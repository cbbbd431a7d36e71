/*
 * Read model for listing a Botrix data set: its code, description, key and an optional integration
 * date.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix.Entidades {
    public class MV_ConsultaRotinasAutomaticasBotrixConjuntoDados {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string ChaveConjuntoDados { get; set; }
        public DateTime? DataIntegracao { get; set; }
    }
}
