/*
 * Loads one project requirement by primary key. When the key has no row, it throws
 * RegraDeNegocioException with a user-facing message.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class PesquisarProjetosRequisitos
    {
        private DataBaseEntities _db { get; set; }
        /// <summary>
        /// With a context passed in, the search shares the caller's unit of work. Without one, this
        /// instance owns a fresh DataBaseEntities.
        /// </summary>
        public PesquisarProjetosRequisitos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Find consults tracked entities before the database, so a requirement added in the same
        /// context but not yet saved is returned.
        /// </summary>
        public crm_TAB_ProjetosRequisitos Pesquisar(Int32 cod)
        {
            var requisito = _db.crm_TAB_ProjetosRequisitos.Find(cod);
            if (requisito == null)
                throw new RegraDeNegocioException("Requisito pesquisado não foi encontrado.");
            return requisito;
        }
    }
}
