/*
 * Loads one project stage by primary key through an Entity Framework context. When no stage has
 * that key, it throws RegraDeNegocioException with a user-facing message.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class PesquisarProjetosEtapas
    {
        private DataBaseEntities _db { get; set; }
        /// <summary>
        /// Uses the given context when one is passed, so the lookup shares the caller's tracked
        /// entities. Otherwise it creates its own DataBaseEntities.
        /// </summary>
        public PesquisarProjetosEtapas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

        }

        /// <summary>
        /// Find looks at entities already tracked by the context before querying the database, so a
        /// stage added but not yet saved is found as well.
        /// </summary>
        public crm_TAB_ProjetosEtapas Pesquisar(Int32 cod)
        {
            var etapas = _db.crm_TAB_ProjetosEtapas.Find(cod);
            if (etapas == null)
                throw new RegraDeNegocioException("Etapa pesquisada não foi encontrada.");
            return etapas;
        }
    }
}
