/*
 * Deletes one imported bank-integration file by key. A missing key raises RegraDeNegocioException,
 * and the entity's Validar with TipoDeValidacao.Remove runs before removal and can stop it.
 * Passing persisteEntidade false leaves the removal pending in the shared context, so the caller
 * can save it together with other changes.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Arquivos
{
    public class ExcluirArquivos
    {
        private DataBaseEntities _db;

        public ExcluirArquivos(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int cod, bool persisteEntidade = true)
        {
            var arquivo = _db.TAB_FinanceiroIntegracoesBancosArquivos.Find(cod);

            if (arquivo == null) throw new RegraDeNegocioException("Arquivo não foi encontrado para realizar a exclusão.");

            arquivo.Validar(TipoDeValidacao.Remove, _db);

            _db.TAB_FinanceiroIntegracoesBancosArquivos.Remove(arquivo);
            if (persisteEntidade) _db.SaveChanges();
        }
    }
}
