/*
 * Deletes seed product state integration rows by key. Each delete loads the row, validates it for
 * exclusion and marks it removed, then saves now or leaves saving to the caller.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Sementes.IntegracoesEstaduais
{
    public class ExcluirProdutosSementesIntegracoesEstaduais
    {
        private DataBaseEntities _db;

        public ExcluirProdutosSementesIntegracoesEstaduais(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// An unknown key throws RegraDeNegocioException before anything is removed, and Validar
        /// may also reject the delete. With persisteEntidade false, the removal takes effect only
        /// when the shared context is saved.
        /// </summary>
        public void Excluir(int codProdutosSementesIntegracoesEstaduais, bool persisteEntidade = true)
        {
            TAB_ProdutosSementesIntegracoesEstaduais productSementesIntegracoesEstaduais = _db.TAB_ProdutosSementesIntegracoesEstaduais.Find(codProdutosSementesIntegracoesEstaduais);

            if (productSementesIntegracoesEstaduais == null)
                throw new RegraDeNegocioException("Integração estadual não foi encontrada para realizar a exclusão.");

            productSementesIntegracoesEstaduais.Validar(TipoDeValidacao.Exclusao, _db);

            _db.TAB_ProdutosSementesIntegracoesEstaduais.Remove(productSementesIntegracoesEstaduais);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Each key is removed without saving, and one SaveChanges then commits them together. A
        /// failing key stops the loop, so nothing is saved here.
        /// </summary>
        public void Excluir(List<int> listCodProdutosAgrotoxicosIntegracoes, bool persisteEntidade = true)
        {
            foreach (int codProdutoAgrotoxicoIntegracao in listCodProdutosAgrotoxicosIntegracoes)
            {
                this.Excluir(codProdutoAgrotoxicoIntegracao, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
