/*
 * Removes the lot detail row matching a user, product and lot code, optionally saving at once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Lote.LotesDetalhes
{
    public class ExcluirProdutosLotesDetalhes
    {
        private DataBaseEntities _db;

        public ExcluirProdutosLotesDetalhes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Excluir(int codUsuarios, int codProdutos, string lote, bool persisteEntidade)
        {
            try
            {
                // Only the first match is removed; when none exists nothing changes, though
                // SaveChanges still runs if requested.
                var lotesDetalhes = _db.TAB_ProdutosLotesDetalhes.Where(x => x.CodUsuarios == codUsuarios && x.CodProdutos == codProdutos && x.Lote == lote).FirstOrDefault();

                if(lotesDetalhes != null)
                    _db.TAB_ProdutosLotesDetalhes.Remove(lotesDetalhes);

                // With persisteEntidade false, the removal waits in the shared context for the
                // caller's save.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
