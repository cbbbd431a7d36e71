/*
 * Looks up one automatic CTE posting routine by code. A positive code must exist or a
 * RegraDeNegocioException is thrown, while zero or a negative code returns null without querying.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.LancamentoCte
{
    public class PesquisarRotinasAutomaticasLancamentoCte
    {
        private readonly DataBaseEntities _db;

        public PesquisarRotinasAutomaticasLancamentoCte(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasLancamentoCte Pesquisar(int codLancamentoCte = 0)
        {
            TAB_RotinasAutomaticasLancamentoCte lancamentoCte = null;
        
            // Null comes back only for non-positive codes, since a missing positive code throws
            // instead.
            if (codLancamentoCte > 0)
            {
                lancamentoCte = _db.TAB_RotinasAutomaticasLancamentoCte.Find(codLancamentoCte);
                if (lancamentoCte == null)
                {
                    throw new RegraDeNegocioException("Lançamento CTE não encontrada, realize a pesquisa novamente.");
                }
            }
            return lancamentoCte;
        }     
    }
}
