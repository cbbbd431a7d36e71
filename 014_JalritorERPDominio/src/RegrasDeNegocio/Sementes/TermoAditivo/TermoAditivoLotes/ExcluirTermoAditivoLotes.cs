/*
 * Removes every lot row that belongs to one additive term. The removal can be left unsaved so that
 * the caller commits it along with other changes on the shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.TermoAditivoLotes
{
    public class ExcluirTermoAditivoLotes
    {
        private readonly DataBaseEntities _db;
        public ExcluirTermoAditivoLotes(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// persiste defaults to true, so a direct call saves at once. ExcluirTermoAditivo passes
        /// false and saves later itself.
        /// </summary>
        public void Excluir(int cod, bool persiste = true)
        {
            List<TAB_SementesTermoAditivoLotes> listMvTermoAditivoLotes = _db.TAB_SementesTermoAditivoLotes.Where(x => x.CodTermoAditivo == cod).ToList();

            if (listMvTermoAditivoLotes == null)
            {
                throw new RegraDeNegocioException("Ocorreu um problema ao excluir os Lotes vinculados com o Termo Aditivo.");
            }

            // RemoveRange with an empty list changes nothing, so a term without lots passes
            // through.
            _db.TAB_SementesTermoAditivoLotes.RemoveRange(listMvTermoAditivoLotes);

            if (persiste) _db.SaveChanges();
        }
    }
}
