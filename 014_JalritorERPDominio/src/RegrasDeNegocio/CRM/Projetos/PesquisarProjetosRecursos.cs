/*
 * Loads one project resource by primary key. When nothing matches, it throws
 * RegraDeNegocioException rather than returning null.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class PesquisarProjetosRecursos
    {
        private DataBaseEntities _db { get; set; }
        /// <summary>
        /// Reuses the caller's context when one is given, so results match that context's tracked
        /// state. Otherwise it creates a new DataBaseEntities.
        /// </summary>
        public PesquisarProjetosRecursos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Find returns an already tracked resource without a query, and otherwise reads it from
        /// the database by key.
        /// </summary>
        public crm_TAB_ProjetosRecursos Pesquisar(Int32 cod)
        {
            var requisito = _db.crm_TAB_ProjetosRecursos.Find(cod);
            if (requisito == null)
                throw new RegraDeNegocioException("Recurso pesquisado não foi encontrado.");
            return requisito;
        }
    }
}
