/*
 * Loads one imported bank-integration file by primary key through the context's Find and raises
 * RegraDeNegocioException when no row exists, so callers never get null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Arquivos
{
    public class PesquisarArquivos
    {
        private DataBaseEntities _db;

        public PesquisarArquivos(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_FinanceiroIntegracoesBancosArquivos Pesquisar(int cod)
        {
            var arquivo = _db.TAB_FinanceiroIntegracoesBancosArquivos.Find(cod);
            if (arquivo == null) throw new RegraDeNegocioException("Arquivo não foi encontrado, realize a pesquisa novamente.");

            return arquivo;
        }
    }
}
