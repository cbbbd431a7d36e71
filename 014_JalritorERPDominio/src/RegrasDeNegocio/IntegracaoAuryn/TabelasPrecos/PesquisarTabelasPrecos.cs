/*
 * Fetches one Auryn price-table mapping by primary key and returns the tracked entity. It throws
 * RegraDeNegocioException instead of returning null when none exists.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.TabelasPrecos
{
    public class PesquisarTabelasPrecos
    {

        private DataBaseEntities _db;
        public PesquisarTabelasPrecos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_AurynTabelasPrecos Pesquisar(int cod)
        {
            // Find answers from the context's tracked entities when present, without a database
            // round trip.
            var aurynTabelasPrecos = _db.TAB_AurynTabelasPrecos.Find(cod);
            if (aurynTabelasPrecos == null)
                throw new RegraDeNegocioException("Configuração pesquisada não foi encontrada.");

            return aurynTabelasPrecos;
        }

    }
}
