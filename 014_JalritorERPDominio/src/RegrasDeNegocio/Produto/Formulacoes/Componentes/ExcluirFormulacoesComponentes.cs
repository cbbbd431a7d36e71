/*
 * Deletes one formulation component by key after validating it for removal, and saves only when
 * asked.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes
{
    public class ExcluirFormulacoesComponentes
    {
        private DataBaseEntities _db;

        public ExcluirFormulacoesComponentes(DataBaseEntities db = null)
        {
            _db = db != null ? db : new DataBaseEntities();
        }

        public void Excluir(int codProdutosFormulacoesComponentes, bool persisteEntidade, bool ajustarOrdem = true)
        {
            TAB_ProdutosFormulacoesComponentes formulacaoComponente = _db.TAB_ProdutosFormulacoesComponentes.Find(codProdutosFormulacoesComponentes);

            if (formulacaoComponente == null)
                throw new RegraDeNegocioException("Não foi possível remover, componente da formulação não encontrado.");

            // Validation runs before Remove, so if it throws the context is left unchanged;
            // ajustarOrdem is passed through to it.
            formulacaoComponente.Validar(TipoDeValidacao.Excluir, _db, ajustarOrdem);

            _db.TAB_ProdutosFormulacoesComponentes.Remove(formulacaoComponente);

            // With false, the removal stays pending until the caller saves this same context.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
