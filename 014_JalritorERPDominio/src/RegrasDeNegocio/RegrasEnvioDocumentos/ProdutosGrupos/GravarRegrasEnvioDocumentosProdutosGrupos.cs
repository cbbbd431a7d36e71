/*
 * Builds and inserts a new product-group link for a document-sending rule from its view model,
 * following the same steps as the operation-nature save. It creates the entity, links it to its
 * parent rule, validates it as an insert, adds it to the context and can save right away.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.ProdutosGrupos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.ProdutosGrupos
{
    public class GravarRegrasEnvioDocumentosProdutosGrupos
    {
        DataBaseEntities _db;

        /// <summary>
        /// A shared context lets these inserts join the same SaveChanges as the parent rule and its
        /// other child links.
        /// </summary>
        public GravarRegrasEnvioDocumentosProdutosGrupos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// The view model's Cod is never read. Each call adds a new row and returns the tracked
        /// entity, so calling it twice with the same data adds two links unless Validar rejects the
        /// second.
        /// </summary>
        public Repositorio.ModelERP.TAB_RegrasEnvioDocumentosProdutosGrupos Gravar(MV_ProdutosGruposRegrasEnvioDocumentos mvRegrasEnvioDocumentosProdutosGrupos
           , bool persisteEntidade)
        {
            try
            {

                Repositorio.ModelERP.TAB_RegrasEnvioDocumentosProdutosGrupos RegrasEnvioDocumentosProdutosGrupos = new Repositorio.ModelERP.TAB_RegrasEnvioDocumentosProdutosGrupos();

                TipoDeValidacao tipoValidacao = TipoDeValidacao.Inserir;

                // A parent entity takes priority over CodRegrasEnvioDocumentos. Only one of the
                // two is set on the new link.
                if (mvRegrasEnvioDocumentosProdutosGrupos.TAB_RegrasEnvioDocumentos != null)
                    RegrasEnvioDocumentosProdutosGrupos.TAB_RegrasEnvioDocumentos = mvRegrasEnvioDocumentosProdutosGrupos.TAB_RegrasEnvioDocumentos;
                else
                    RegrasEnvioDocumentosProdutosGrupos.CodRegrasEnvioDocumentos = mvRegrasEnvioDocumentosProdutosGrupos.CodRegrasEnvioDocumentos;

                RegrasEnvioDocumentosProdutosGrupos.CodProdutosGrupos = mvRegrasEnvioDocumentosProdutosGrupos.CodProdutosGrupos;

                //
                // VALIDA O MV ANTES DE ADICIONAR REGRAS ENVIO DE DOCUMENTOS GRUPOS DE PRODUTOS
                RegrasEnvioDocumentosProdutosGrupos.Validar(tipoValidacao, _db);

                //
                // ADICIONA REGRAS ENVIO DE DOCUMENTOS GRUPOS DE PRODUTOS
                _db.TAB_RegrasEnvioDocumentosProdutosGrupos.Add(RegrasEnvioDocumentosProdutosGrupos);

                // Pass false to save later in one batch. Until then, the added link exists only in
                // the context.
                if (persisteEntidade)
                    _db.SaveChanges();


                return RegrasEnvioDocumentosProdutosGrupos;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only RegraDeNegocioException is caught and rewrapped, keeping its message. Every
                // other exception reaches the caller as thrown.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
