/*
 * Returns the currency with the given code and throws a business-rule error instead of returning
 * null. Lookups go through Find, so entities already tracked by a shared context are returned
 * without a query.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Moedas
{
    public class PesquisarMoeda
    {
        private DataBaseEntities db;

        public PesquisarMoeda(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_Moedas Pesquisar(int Cod)
        {
            var moeda = db.TAB_Moedas.Find(Cod);

        if (moeda == null)
            throw new RegraDeNegocioException("Moeda pesquisado não foi encontrado.");

            return moeda;
        }
    }
}
