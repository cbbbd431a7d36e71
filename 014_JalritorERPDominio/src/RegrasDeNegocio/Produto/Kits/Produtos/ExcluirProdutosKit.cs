/*
 * Removes kit item rows, either one by its code or every item under a parent product, and
 * validates each one for deletion before it is removed. Both methods only stage changes on the
 * shared context. They save only when persisteEntidade is true, so a caller passing false, as
 * GravarProdutosKit does, must call SaveChanges itself.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.Linq;
using Exception = Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos
{
    public class ExcluirProdutosKit
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Passing a context lets these removals join the caller's pending changes; without one a
        /// new context is created.
        /// </summary>
        public ExcluirProdutosKit(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codProdutosKits, bool persisteEntidade)
        {
            TAB_ProdutosKit kit = _db.TAB_ProdutosKit.Find(codProdutosKits);

            // An unknown code is raised as a business rule error instead of being ignored.
            if (kit == null) throw new Exception.RegraDeNegocioException("Não foi possível remover, produto não encontrado.");

            kit.Validar(TipoDeValidacao.Excluir, _db);

            _db.TAB_ProdutosKit.Remove(kit);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void ExcluirTodos(int codProdutosKitPai, bool persisteEntidade)
        {
            var prodsKits = _db.TAB_ProdutosKit.Where(pk => pk.CodProdutosPai == codProdutosKitPai).ToList();
            // Every item is validated before any is removed, so one failing item throws before the
            // range or the prices are staged.
            prodsKits.ForEach(x => x.Validar(TipoDeValidacao.Excluir, _db));

            _db.TAB_ProdutosKit.RemoveRange(prodsKits);

            // exclui os preços que compoem o kit
            new Preco(_db).ExcluirProdutosPrecos(codProdutosKitPai, false);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
