/*
 * Lookups for the Botrix configuration, one data set and one expression, over a context that can
 * be shared with the save classes. The two lookups by code throw a business error when the row is
 * missing, while the configuration lookup returns null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix {
    public class PesquisarRotinasAutomaticasBotrix {

        private DataBaseEntities _db;

        public PesquisarRotinasAutomaticasBotrix(DataBaseEntities db = null) {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Reads the first configuration row with no filter or ordering; an empty table yields
        /// null.
        /// </summary>
        public TAB_RotinasAutomaticasBotrix Pesquisar() {
            return _db.TAB_RotinasAutomaticasBotrix.FirstOrDefault();
        }

        public TAB_RotinasAutomaticasBotrixConjuntoDados PesquisarConjuntoDados(int codRotinasAutomaticasBotrixConjuntoDados) {
            // Find can answer from entities already tracked by the context before it queries the
            // database.
            TAB_RotinasAutomaticasBotrixConjuntoDados conjuntoDados = _db.TAB_RotinasAutomaticasBotrixConjuntoDados.Find(codRotinasAutomaticasBotrixConjuntoDados);
            if (conjuntoDados == null) throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Conjunto de dados não encontrado, realize a pesquisa novamente.");
            return conjuntoDados;
        }

        public TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao PesquisarConjuntoDadosExpressao(int codRotinasAutomaticasBotrixConjuntoDadosExpressa) {
            TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao conjuntoDadosExpressao = _db.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao.Find(codRotinasAutomaticasBotrixConjuntoDadosExpressa);
            if (conjuntoDadosExpressao == null) throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Expressão do Conjunto de dados não encontrada, realize a pesquisa novamente.");
            return conjuntoDadosExpressao;
        }

    }
}
