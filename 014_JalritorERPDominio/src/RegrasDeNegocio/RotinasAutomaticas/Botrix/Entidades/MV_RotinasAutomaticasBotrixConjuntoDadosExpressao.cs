/*
 * Input model for GravarConjuntoDadosExpressao: Edit chooses an update of row Cod, otherwise an
 * insert.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix.Entidades {
    public class MV_RotinasAutomaticasBotrixConjuntoDadosExpressao {
        public int Cod { get; set; }
        /// <summary>
        /// Set by GravarConjuntoDados to a parent not yet saved; when present it replaces the
        /// parent code and skips the parent existence check.
        /// </summary>
        internal TAB_RotinasAutomaticasBotrixConjuntoDados TAB_RotinasAutomaticasBotrixConjuntoDados { get; set; }
        public int CodRotinasAutomaticasBotrixConjuntoDados { get; set; }
        public string ExpressaoCrontab { get; set; }
        public string ExpressaoExcluir { get; set; }
        public string FiltroSQLConsulta { get; set; }
        public bool Edit { get; set; }
    }
}
