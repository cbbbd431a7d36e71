/*
 * Loads one formulation component by primary key through a context that is either supplied or
 * created here, and turns a missing row into a business-rule error.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes {
    public class PesquisarFormulacoesComponentes {
        private DataBaseEntities _db;

        public PesquisarFormulacoesComponentes(DataBaseEntities db = null) {
            if (db != null) _db = db; else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Never returns null. A missing key raises a business-rule exception that asks the user to
        /// search again.
        /// </summary>
        public TAB_ProdutosFormulacoesComponentes Pesquisar(int cod) {
            TAB_ProdutosFormulacoesComponentes tab_ProdutosFormulacoesComponentes = _db.TAB_ProdutosFormulacoesComponentes.Find(cod);
            if (tab_ProdutosFormulacoesComponentes == null) throw new RegraDeNegocioException("Componente da formulação não encontrado, realize a pesquisa novamente.");
            return tab_ProdutosFormulacoesComponentes;
        }
    }
}
