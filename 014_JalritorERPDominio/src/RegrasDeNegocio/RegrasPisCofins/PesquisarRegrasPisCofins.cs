/*
 * Loads one Pis/Cofins rule by its key through Find on the context given to or created by the
 * constructor. A missing row becomes a RegraDeNegocioException instead of a null return.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins
{
    public class PesquisarRegrasPisCofins
    {
        private DataBaseEntities _db;

        public PesquisarRegrasPisCofins(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public Repositorio.ModelERP.TAB_RegrasPisCofins Pesquisar(int cod)
        {
            var entidade = _db.TAB_RegrasPisCofins.Find(cod);

            if (entidade == null)
                throw new RegraDeNegocioException("Pesquisa de Regra de Pis/Cofins não encontrada, realize a pesquisa novamente.");

            return entidade;
        }        
    }
}
