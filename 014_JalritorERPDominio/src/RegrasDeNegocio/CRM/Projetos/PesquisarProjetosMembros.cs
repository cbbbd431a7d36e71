/*
 * Loads one project member by primary key. When the key does not exist, it throws
 * RegraDeNegocioException instead of returning null.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class PesquisarProjetosMembros
    {
        private DataBaseEntities _db { get; set; }
        /// <summary>
        /// A passed context is reused so the lookup sees the caller's pending changes. Without one,
        /// this instance opens its own DataBaseEntities.
        /// </summary>
        public PesquisarProjetosMembros(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Find checks tracked entities first and queries the database only when the member is not
        /// already in the context.
        /// </summary>
        public crm_TAB_ProjetosMembros Pesquisar(Int32 cod)
        {
            var membro = _db.crm_TAB_ProjetosMembros.Find(cod);
            if (membro == null)
                throw new RegraDeNegocioException("Membro pesquisado não foi encontrado.");
            return membro;
        }
    }
}
