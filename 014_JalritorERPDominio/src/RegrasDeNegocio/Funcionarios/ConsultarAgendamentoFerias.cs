/*
 * Builds a query of one employee's vacation schedules, projected into a view model that holds only
 * the schedule code and its start and end dates, then ordered by code. The query is deferred and
 * returned unexecuted. It runs against this instance's context when the caller enumerates it.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios
{
    public class ConsultarAgendamentoFerias
    {

        private DataBaseEntities _db;

        /// <summary>
        /// Without an argument the instance creates its own DataBaseEntities. Passing one lets
        /// several rule classes work in the same context.
        /// </summary>
        public ConsultarAgendamentoFerias(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_AgendamentoFeriasFuncionarios> CarregarDados(int codFuncionarios, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Only building the query runs inside this try. Database errors appear later, when the
            // caller enumerates the result.
            try
            {
                var Agendamentos = this._db.TAB_AgendamentoFeriasFuncionarios.Where(ferias => ferias.CodFuncionarios == codFuncionarios).Select(ferias => new MV_AgendamentoFeriasFuncionarios
                {

                    Cod = ferias.Cod,
                    DataInicioAgendamentoFerias = ferias.DataInicioAgendamentoFerias,
                    DataFinalAgendamentoFerias = ferias.DataFinalAgendamentoFerias
                });

                // Only "Cod" honours direcaoOrdem. Any other value, including the empty default,
                // sorts descending by Cod: "Cod" with Ascending gives 1,2,3, while "Data" with
                // Ascending gives 3,2,1.
                switch (ordem)
                {
                    case "Cod":
                        Agendamentos = direcaoOrdem == SortDirection.Ascending ? Agendamentos.OrderBy(x => x.Cod) : Agendamentos.OrderByDescending(x => x.Cod);
                        break;
                    default:
                        Agendamentos = Agendamentos.OrderByDescending(x => x.Cod);
                        break;
                }
                return Agendamentos;
            }
            catch (RegraDeNegocioException)
            {
                throw;
            }
        }
    }
}
