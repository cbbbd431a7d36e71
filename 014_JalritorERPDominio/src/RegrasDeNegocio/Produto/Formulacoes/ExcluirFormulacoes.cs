/*
 * Removes a formulation by key after validating it for deletion. It either saves at once or leaves
 * the removal pending in a shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes
{
    public class ExcluirFormulacoes
    {
        private DataBaseEntities _db;

        public ExcluirFormulacoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codProdutosFormulacoes, bool persisteEntidade)
        {
            var entidade = _db.TAB_ProdutosFormulacoes.Find(codProdutosFormulacoes);
            if (entidade == null)
                throw new RegraDeNegocioException("Não foi possível remover, formulação não encontrada.");

            entidade.Validar(TipoDeValidacao.Excluir, _db, false);
            _db.TAB_ProdutosFormulacoes.Remove(entidade);

            // With persisteEntidade false, the removal waits for a later SaveChanges on the same
            // context, where it commits together with other pending changes.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
