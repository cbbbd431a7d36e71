/*
 * Loads one ICMS rule by code through a context that is passed in or created here, and raises a
 * business rule error if no rule matches.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS
{
    public class PesquisarRegrasICMS
    {
        private DataBaseEntities _db;

        public PesquisarRegrasICMS(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        /// <summary>
        /// Pesquisa a entidade na banco de dados
        /// </summary>
        /// <param name="cod">Código da regra de ICMS</param>
        /// <returns>TAB_RegrasICMS</returns>
        public TAB_RegrasICMS Pesquisar(int cod)
        {			
			// Find returns the instance the context already tracks when there is one, so with a
			// shared context any unsaved changes to it are visible.
			TAB_RegrasICMS tab = this._db.TAB_RegrasICMS.Find(cod);
			
			// An unknown code raises RegraDeNegocioException, so callers never receive null.
			if (tab == null)
				throw new RegraDeNegocioException("Pesquisa de Regra de ICMS não encontrada, realize a pesquisa novamente.");
			
			return tab;
        }
    }
}
