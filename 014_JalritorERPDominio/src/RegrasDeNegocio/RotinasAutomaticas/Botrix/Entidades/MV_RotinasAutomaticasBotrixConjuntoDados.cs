/*
 * Input model for GravarConjuntoDados: Edit chooses update or insert, and
 * CodRotinasAutomaticasBotrix must name an existing configuration. ConjuntoDadosExpressoes is read
 * only on insert.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix.Entidades {
    public class MV_RotinasAutomaticasBotrixConjuntoDados {

        /// <summary>
        /// Starts with an empty expression list so callers can add items without a null check.
        /// </summary>
        public MV_RotinasAutomaticasBotrixConjuntoDados() {
            ConjuntoDadosExpressoes = new List<MV_RotinasAutomaticasBotrixConjuntoDadosExpressao>();
        }

        public int Cod { get; set; }
        public int CodRotinasAutomaticasBotrix { get; set; }
        public string Descricao { get; set; }
        public string ChaveConjuntoDados { get; set; }
        public string SQLConsulta { get; set; }
        public DateTime? DataIntegracao { get; set; }
        public bool Edit { get; set; }
        public List<MV_RotinasAutomaticasBotrixConjuntoDadosExpressao> ConjuntoDadosExpressoes { get; set; }

    }
}
