/*
 * Deletes an additive term together with its lot rows. The lot rows are queued for removal first,
 * unsaved, and then the term is queued. When persiste is true, one SaveChanges commits both.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo
{
    public class ExcluirTermoAditivo
    {
        public readonly DataBaseEntities _db;
        public ExcluirTermoAditivo(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }
        public void Excluir(int cod, bool persiste)
        {
            new TermoAditivoLotes.ExcluirTermoAditivoLotes(_db).Excluir(cod, false);

            var mvTermoAditivo = _db.TAB_SementesTermoAditivo.Find(cod);

            // If no term has this code, the exception is thrown with the lot removals still queued
            // on the context.
            if (mvTermoAditivo == null)
            {
                throw new RegraDeNegocioException("Não foi encontrado um Termo Aditivo com esse Código.");
            }
            _db.TAB_SementesTermoAditivo.Remove(mvTermoAditivo);

            if (persiste) _db.SaveChanges();
        }
    }
}
