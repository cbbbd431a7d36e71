/*
 * Builds a sortable query over the automatic-routine log for listing. CarregarDados projects each
 * TAB_RotinasAutomaticasLog row into an MV_RotinasAutomaticasLog and applies an ordering chosen by
 * field name and direction. The result is a deferred IQueryable, so nothing runs against the
 * database until the caller enumerates it. The context held here must still be alive at that
 * point.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs.Entidades;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs
{
    public class ConsultarRotinasAutomaticasLog
    {
        /// <summary>
        /// Either the caller's context or one created here; this class never disposes a context it
        /// created.
        /// </summary>
        private DataBaseEntities db;

        public ConsultarRotinasAutomaticasLog(DataBaseEntities db = null)
        {
            if (db != null)
            {
                this.db = db;
            }
            else
            {
                this.db = new DataBaseEntities();
            }
        }

        /// <summary>Pesquisar Rotinas Automaticas no Log de acordo com filtro informado.</summary>
        /// <param name="ordem">Campo de ordenação dos dados.</param> 
        /// <param name="direcaoOrdem">Indica se a ordenação será ascendente ou descendente.</param>
        public IQueryable<MV_RotinasAutomaticasLog> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Todos os campos que poderão ser ordenados nesta coluna devem estar listados no switch.
            IQueryable<MV_RotinasAutomaticasLog> rotinasAutomaticasLog = (from rotLog in db.TAB_RotinasAutomaticasLog
                                                                         select new MV_RotinasAutomaticasLog
                                                                         {
                                                                             // RotinaDescricao is not projected; it is computed
                                                                             // from Rotina after the rows are read.
                                                                             Cod = rotLog.Cod,
                                                                             Rotina = rotLog.Rotina,
                                                                             Data = rotLog.Data,
                                                                             Descricao = rotLog.Descricao,
                                                                         });

            // Matching is exact and case-sensitive; a null, empty or unknown ordem falls to the
            // default case.
            switch (ordem)
            {
                case "Rotina":
                    // Each branch replaces the query variable, so only one ordering is applied.
                    rotinasAutomaticasLog = direcaoOrdem == SortDirection.Ascending ?
                         rotinasAutomaticasLog.OrderBy(x => x.Rotina) :
                         rotinasAutomaticasLog.OrderByDescending(x => x.Rotina);
                    break;
                case "Data":
                    rotinasAutomaticasLog = direcaoOrdem == SortDirection.Ascending ?
                         rotinasAutomaticasLog.OrderBy(x => x.Data) :
                         rotinasAutomaticasLog.OrderByDescending(x => x.Data);
                    break;
                case "Descricao":
                    rotinasAutomaticasLog = direcaoOrdem == SortDirection.Ascending ?
                         rotinasAutomaticasLog.OrderBy(x => x.Descricao) :
                         rotinasAutomaticasLog.OrderByDescending(x => x.Descricao);
                    break;
                default:
                    // The default ignores direcaoOrdem and puts the highest Cod first, so ordem
                    // "data" with Ascending still sorts by Cod descending.
                    rotinasAutomaticasLog = rotinasAutomaticasLog.OrderByDescending(x => x.Cod);
                    break;
            }

            return rotinasAutomaticasLog;
        }
    }
}
