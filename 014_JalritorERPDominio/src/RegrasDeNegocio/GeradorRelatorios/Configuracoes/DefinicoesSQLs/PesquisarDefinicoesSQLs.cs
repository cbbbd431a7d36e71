/*
 * Fetches one SQL definition by code through Find, which checks entities the context already
 * tracks before it queries the database. A missing row becomes a RegraDeNegocioException whose
 * message asks the user to search again.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.DefinicoesSQLs
{
    public class PesquisarDefinicoesSQLs
    {
        private DataBaseEntities _db;

        public PesquisarDefinicoesSQLs(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public TAB_GeradorRelatoriosSQLs Pesquisar(int codDefinicaoSQL)
        {
            var tabGeradorRelatoriosSQLs = _db.TAB_GeradorRelatoriosSQLs.Find(codDefinicaoSQL);

            if (tabGeradorRelatoriosSQLs == null)
                throw new RegraDeNegocioException("Definição de SQL do gerador do relatórios não encontrada, realize a pesquisa novamente.");

            return tabGeradorRelatoriosSQLs;
        }
    }
}
