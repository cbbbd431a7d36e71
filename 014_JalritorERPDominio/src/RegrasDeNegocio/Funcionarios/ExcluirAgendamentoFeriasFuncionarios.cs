/*
 * Deletes one vacation schedule by primary key and commits at once. A key that matches no row
 * raises RegraDeNegocioException, so Remove never receives null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Funcionarios
{
    public class ExcluirAgendamentoFeriasFuncionarios
    {
        private DataBaseEntities _db;

        public ExcluirAgendamentoFeriasFuncionarios(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codAgendamentoFeriasFuncionarios)
        {
            // Find looks at entities the context already tracks before it queries the database.
            var agendamentosFeriasFuncionarios = _db.TAB_AgendamentoFeriasFuncionarios.Find(codAgendamentoFeriasFuncionarios);
            if (agendamentosFeriasFuncionarios == null)
                throw new RegraDeNegocioException("Agendamento de férias não encontrado.");

            _db.TAB_AgendamentoFeriasFuncionarios.Remove(agendamentosFeriasFuncionarios);
            // In a shared context SaveChanges also commits every other pending change, not only
            // this removal.
            _db.SaveChanges();
        }
    }
}
