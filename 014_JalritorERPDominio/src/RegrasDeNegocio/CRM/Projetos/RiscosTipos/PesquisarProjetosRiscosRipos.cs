/*
 * Fetches one project risk type by primary key, throwing RegraDeNegocioException when the key does
 * not exist.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.RiscosTipos
{
    public class PesquisarProjetosRiscosRipos
    {
        private DataBaseEntities _db { get; set; }
        /// <summary>
        /// Uses the given context so the lookup shares the caller's tracked entities. Otherwise it
        /// creates its own DataBaseEntities.
        /// </summary>
        public PesquisarProjetosRiscosRipos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Find returns an already tracked risk type without a query, and otherwise loads it from
        /// the database by key.
        /// </summary>
        public crm_TAB_ProjetosRiscosTipos Pesquisar(Int32 cod)
        {
            var tipos = _db.crm_TAB_ProjetosRiscosTipos.Find(cod);
            if (tipos == null)
                throw new RegraDeNegocioException("Tipo de Risco pesquisado não foi encontrado.");
            return tipos;
        }
    }
}
