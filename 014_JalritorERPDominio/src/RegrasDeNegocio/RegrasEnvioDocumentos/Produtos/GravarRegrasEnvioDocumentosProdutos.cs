/*
 * Adds one product link to a document-sending rule from the view model, always validated as an
 * insert. The new row is validated, added to the context and saved unless persisteEntidade is
 * false. It is then returned to the caller.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Produtos
{
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Util;
    using Jalritor.Util.UI.Mensagens;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Jalritor.ERP.Dominio;

    public class GravarRegrasEnvioDocumentosProdutos
    {
        private DataBaseEntities _db;

        public GravarRegrasEnvioDocumentosProdutos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_RegrasEnvioDocumentosProdutos Gravar(Entidades.MV_ProdutosRegrasEnvioDocumentos mvRegrasEnvioDocumentosProdutos, bool persisteEntidade = true)
        {
            try
            {
                TAB_RegrasEnvioDocumentosProdutos entidade = new TAB_RegrasEnvioDocumentosProdutos();

                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Insert;

                // Assigning the rule object lets the context link the two rows, so a rule added in
                // the same context but not yet saved can be used. Otherwise the numeric rule key
                // is copied.
                if (mvRegrasEnvioDocumentosProdutos.TAB_RegrasEnvioDocumentos != null)
                    entidade.TAB_RegrasEnvioDocumentos = mvRegrasEnvioDocumentosProdutos.TAB_RegrasEnvioDocumentos;
                else
                    entidade.CodRegrasEnvioDocumentos = mvRegrasEnvioDocumentosProdutos.CodRegrasEnvioDocumentos;

                entidade.CodProdutos = mvRegrasEnvioDocumentosProdutos.CodProdutos;

                // Validation runs before Add, so a rejected link is never placed in the context.
                entidade.Validar(tipoDeValidacao, _db);

                _db.TAB_RegrasEnvioDocumentosProdutos.Add(entidade);

                // With persisteEntidade false the returned row is only added to the context. The
                // caller must save through the same context.
                if (persisteEntidade)
                    _db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business exceptions are rewrapped: the message is kept and the original
                // becomes the inner exception. Any other exception passes through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
