/*
 * Removes one rule-to-price-type link by key. It loads the row, rejects a missing key with a
 * business-rule exception, runs the entity's delete validation, then marks the row removed. Saving
 * is optional, so a caller can batch several removals on a shared context and commit once.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.ProdutosPrecosTipos
{
    public class ExcluirRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos
    {
        Repositorio.DataBaseEntities _db;

        public ExcluirRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new Repositorio.DataBaseEntities();
        }

        public void Excluir(int codRegrasProdutosPrecosTipos, bool persisteEntidade = true)
        {
            TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos entRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos = _db.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.Find(codRegrasProdutosPrecosTipos);

            if (entRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos == null)
                throw new RegraDeNegocioException("Não foi possível remover, Tabela de Preço não encontrada.");

            // Validation runs before Remove, so a rejected deletion leaves nothing pending in the
            // context.
            entRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.Validar(Util.TipoDeValidacao.Excluir, _db);

            _db.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.Remove(entRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos);

            // When persisteEntidade is false, the removal stays pending in _db until the caller
            // saves that same context.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
