/*
 * Inserts a vacation schedule. It copies the start date, end date and employee code onto a new
 * TAB_AgendamentoFeriasFuncionarios, validates it with TipoDeValidacao.Gravar and adds it to the
 * context. persisteEntidade decides whether SaveChanges runs here or is left to the caller that
 * shares the context. The input's Cod is never copied, so this class cannot update an existing
 * schedule.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Runtime;
using System.Runtime.Versioning;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios
{
    public class GravarAgendamentoFeriasFuncionarios
    {
        private DataBaseEntities _db;

        public GravarAgendamentoFeriasFuncionarios(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public TAB_AgendamentoFeriasFuncionarios Gravar(MV_AgendamentoFeriasFuncionarios agendamentoFeriasFuncionarios, bool persisteEntidade)
        {
            TAB_AgendamentoFeriasFuncionarios agendamentoFeriasFuncionariosClasse = new TAB_AgendamentoFeriasFuncionarios();

            try
            {
                agendamentoFeriasFuncionariosClasse.DataInicioAgendamentoFerias = agendamentoFeriasFuncionarios.DataInicioAgendamentoFerias;
                agendamentoFeriasFuncionariosClasse.DataFinalAgendamentoFerias = agendamentoFeriasFuncionarios.DataFinalAgendamentoFerias;
                agendamentoFeriasFuncionariosClasse.CodFuncionarios = agendamentoFeriasFuncionarios.CodFuncionarios;

                // No rule on the dates is checked in this class; any such rule lives in Validar,
                // which also receives the context.
                agendamentoFeriasFuncionariosClasse.Validar(TipoDeValidacao.Gravar, _db);

                _db.TAB_AgendamentoFeriasFuncionarios.Add(agendamentoFeriasFuncionariosClasse);

                // With false, the entity is only tracked as Added and is lost if the context is
                // discarded without SaveChanges.
                if (persisteEntidade == true)
                    _db.SaveChanges();

                return agendamentoFeriasFuncionariosClasse;
            }
            catch (RegraDeNegocioException ex)
            {
                // Wraps the validation error while keeping its message for display.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
