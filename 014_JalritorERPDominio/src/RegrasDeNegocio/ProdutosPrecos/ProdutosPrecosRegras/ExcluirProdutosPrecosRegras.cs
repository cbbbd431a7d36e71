/*
 * Deletes one price rule by its key. The rule is loaded from the context, and a missing key is
 * refused with a business-rule error. The rule's delete validation runs next, then the rule is
 * removed, with the removal written only when the caller asks.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras {
    public class ExcluirProdutosPrecosRegras {

        private DataBaseEntities _db;

        /// <summary>
        /// With no context passed, the class creates its own. Passing a shared one lets this
        /// removal commit with other pending changes.
        /// </summary>
        public ExcluirProdutosPrecosRegras(DataBaseEntities db = null) {
            if (db == null) {
                _db = new DataBaseEntities();
            } else {
                _db = db;
            }
        }
        public void Excluir(int codRegras, bool persisteEntidade) {
            TAB_ProdutosPrecosRegras produtosPrecosRegras = _db.TAB_ProdutosPrecosRegras.Find(codRegras);
            if (produtosPrecosRegras == null) {
                throw new RegraDeNegocioException("Não foi possível remover, regra de preço não encontrada.");
            }
            // Validation runs before Remove, so a rejected deletion leaves the context untouched.
            produtosPrecosRegras.Validar(Util.TipoDeValidacao.Excluir, _db);
            _db.TAB_ProdutosPrecosRegras.Remove(produtosPrecosRegras);

            // When false, nothing reaches the database until the caller saves the same context.
            if (persisteEntidade) {
                _db.SaveChanges();
            }
        }

    }

}
