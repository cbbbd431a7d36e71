/*
 * Removes the first vehicle-details row that matches a user code and a chassis value, does nothing
 * when no row matches, and saves only when asked.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes
{
    public class ExcluirProdutoVeiculoDetalhes
    {
        private DataBaseEntities _db;

        public ExcluirProdutoVeiculoDetalhes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Exclui um registro com base nas informações de ProdutoVeiculoDetalhes
        /// </summary>
        public void Excluir(int codUsuarios, string lote, bool persisteEntidade)
        {
            try
            {
                // The lote argument is compared with the Chassi column; when several rows match,
                // only the first one returned is removed.
                var produtoVeiculoDetalhes = _db.TAB_ProdutosVeiculosDetalhes
                    .Where(x =>
                        x.CodUsuarios == codUsuarios &&
                        x.Chassi == lote)
                    .FirstOrDefault();

                // A missing row is not treated as an error here, unlike in the other delete
                // classes.
                if (produtoVeiculoDetalhes != null)
                    _db.TAB_ProdutosVeiculosDetalhes.Remove(produtoVeiculoDetalhes);

                // SaveChanges runs even when nothing was removed, which commits any other pending
                // changes in a shared context.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
