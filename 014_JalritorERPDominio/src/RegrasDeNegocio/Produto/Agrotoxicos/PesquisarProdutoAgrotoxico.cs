/*
 * Loads one pesticide product record by key, throwing a business-rule exception when it is absent
 * unless the caller asks for null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos
{
    public class PesquisarProdutoAgrotoxico
    {
        private DataBaseEntities _db;

        public PesquisarProdutoAgrotoxico(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_ProdutosAgrotoxicos Pesquisar(int cod, bool retornarSeNull = false)
        {
            var produtoAgrotoxico = _db.TAB_ProdutosAgrotoxicos.Find(cod);

            // Not found with retornarSeNull false gives !(false || false), so it throws; with true
            // it returns null.
            if (!(retornarSeNull || produtoAgrotoxico != null))
                throw new RegraDeNegocioException("Agrotoxico pesquisado não foi encontrado.");

            return produtoAgrotoxico;
        }
    }
}
