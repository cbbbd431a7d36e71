/*
 * Fetches one card-reconciler routine by key through DbSet.Find, which also checks entities
 * already tracked by the context, and throws a business-rule error instead of returning null. A
 * caller-supplied context shares its tracked entities; otherwise a new one is created.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.ConciliadorasCartoes
{
    public class PesquisarRotinasAutomaticasConciliadorasCartoes
    {
        private DataBaseEntities _db;

        public PesquisarRotinasAutomaticasConciliadorasCartoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasConciliadoraCartoes Pesquisar(int codRotina)
        {
            var rotina = _db.TAB_RotinasAutomaticasConciliadoraCartoes.Find(codRotina);

            if (rotina == null)
                throw new RegraDeNegocioException("Rotina não encontrada, realize a pesquisa novamente.");

            return rotina;
        }
    }
}
