/*
 * Removes product-group links from a document-sending rule by link key, singly or in a list. Each
 * row is found, validated for deletion, and marked for removal. Passing persisteEntidade as false
 * defers SaveChanges to the caller's shared context.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.ProdutosGrupos
{
    using System.Collections.Generic;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Util;
    using Jalritor.Util.UI.Mensagens;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Jalritor.ERP.Dominio;

    public class ExcluirRegrasEnvioDocumentosProdutosGrupos
    {
        private DataBaseEntities _db;

        public ExcluirRegrasEnvioDocumentosProdutosGrupos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        public void Excluir(int codRegrasEnvioDocumentosProdutosGrupos, bool persisteEntidade = true)
        {
            // Find checks tracked entities before the database, so a link added but not yet saved
            // in the same context is found too.
            TAB_RegrasEnvioDocumentosProdutosGrupos entidade = _db.TAB_RegrasEnvioDocumentosProdutosGrupos.Find(codRegrasEnvioDocumentosProdutosGrupos);

            if (entidade == null)
                throw new RegraDeNegocioException("Não foi possível remover, Grupo de Produtos da regra de envio de documentos não encontrada");

            // Delete validation runs before Remove, so a rejected row stays tracked and unchanged.
            entidade.Validar(TipoDeValidacao.Delete, _db);

            _db.TAB_RegrasEnvioDocumentosProdutosGrupos.Remove(entidade);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Saving is off for each key, then one SaveChanges covers them all. A missing key throws
        /// mid-loop before that save, and earlier rows stay pending in the context.
        /// </summary>
        public void Excluir(List<int> codRegrasEnvioDocumentosProdutosGrupos, bool persisteEntidade = true)
        {
            foreach (var item in codRegrasEnvioDocumentosProdutosGrupos)
            {
                Excluir(item, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }

}
