/*
 * Removes product links from a document-sending rule by link key, singly or in a list. Each row is
 * found, validated for deletion, and then marked for removal. Passing persisteEntidade as false
 * skips SaveChanges, so the caller can save several changes together on a shared context.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Produtos
{
    using System.Collections.Generic;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Util;
    using Jalritor.Util.UI.Mensagens;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Jalritor.ERP.Dominio;

    public class ExcluirRegrasEnvioDocumentosProdutos
    {
        private DataBaseEntities _db;

        public ExcluirRegrasEnvioDocumentosProdutos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        public void Excluir(int codRegrasEnvioDocumentosProdutos, bool persisteEntidade = true)
        {
            // Find checks entities already tracked by the context before querying the database.
            TAB_RegrasEnvioDocumentosProdutos entidade = _db.TAB_RegrasEnvioDocumentosProdutos.Find(codRegrasEnvioDocumentosProdutos);

            // An unknown key throws a business exception instead of being ignored.
            if (entidade == null)
                throw new RegraDeNegocioException("Não foi possível remover, produto da regra de envio de documentos não encontrada");

            // Validation runs before Remove, so a failed check leaves the row tracked and
            // unchanged.
            entidade.Validar(TipoDeValidacao.Delete, _db);

            _db.TAB_RegrasEnvioDocumentosProdutos.Remove(entidade);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Each key is removed with saving off, then one SaveChanges covers them all. If a key is
        /// missing, the exception stops the loop before that save. Rows already marked stay pending
        /// in the context. An empty list only calls SaveChanges.
        /// </summary>
        public void Excluir(List<int> codRegrasEnvioDocumentosProdutos, bool persisteEntidade = true)
        {
            foreach (var item in codRegrasEnvioDocumentosProdutos)
            {
                Excluir(item, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }

}
