/*
 * Finds an approval group by key and turns a missing row into a RegraDeNegocioException, so
 * callers never receive null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes
{
	public class PesquisarGruposAprovacoes
    {
        DataBaseEntities _db;
        public PesquisarGruposAprovacoes(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }
		public TAB_GruposAprovacoes Pesquisar(int cod)
		{
			// Find returns an entity the context already tracks before it goes to the database.
			TAB_GruposAprovacoes tabGruposAprovacoes = _db.TAB_GruposAprovacoes.Find(cod);
			if (tabGruposAprovacoes == null)
				throw new RegraDeNegocioException("Grupo de aprovações não encontrado!");

			return tabGruposAprovacoes;
		}
    }
}
