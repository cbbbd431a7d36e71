/*
 * Builds and inserts a new operation-nature link for a document-sending rule from its view model.
 * It validates the link as an insert before adding it to the context. The persisteEntidade flag
 * lets a caller batch several inserts on a shared context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.NaturezasOperacao.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.NaturezasOperacao
{
    public class GravarRegrasEnvioDocumentosNaturezasOperacao
    {
        DataBaseEntities _db;

        /// <summary>
        /// Give the same context used for the parent rule so that TAB_RegrasEnvioDocumentos and
        /// this link are tracked together.
        /// </summary>
        public GravarRegrasEnvioDocumentosNaturezasOperacao(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// A new entity is always created and validated as an insert, so the view model's Cod is
        /// ignored here. The tracked entity is returned to the caller.
        /// </summary>
        public Repositorio.ModelERP.TAB_RegrasEnvioDocumentosNaturezas Gravar(MV_NaturezasOperacaoRegrasEnvioDocumentos mvRegrasEnvioDocumentosNaturezas
           , bool persisteEntidade)
        {
            try
            {

                Repositorio.ModelERP.TAB_RegrasEnvioDocumentosNaturezas RegrasEnvioDocumentosNaturezas = new Repositorio.ModelERP.TAB_RegrasEnvioDocumentosNaturezas();

                TipoDeValidacao tipoValidacao = TipoDeValidacao.Inserir;

                // With a parent entity, the link is attached through the navigation property,
                // which the entity framework resolves when it saves. Without one, the rule code
                // from the view model is copied directly.
                if (mvRegrasEnvioDocumentosNaturezas.TAB_RegrasEnvioDocumentos != null)
                    RegrasEnvioDocumentosNaturezas.TAB_RegrasEnvioDocumentos = mvRegrasEnvioDocumentosNaturezas.TAB_RegrasEnvioDocumentos;
                else
                    RegrasEnvioDocumentosNaturezas.CodRegrasEnvioDocumentos = mvRegrasEnvioDocumentosNaturezas.CodRegrasEnvioDocumentos;

                RegrasEnvioDocumentosNaturezas.CodNaturezaOperacao = mvRegrasEnvioDocumentosNaturezas.CodNaturezaOperacao;

                //
                // VALIDA O MV ANTES DE ADICIONAR REGRAS ENVIO DE DOCUMENTOS NATUREZAS DE OPERAÇÃO
                RegrasEnvioDocumentosNaturezas.Validar(tipoValidacao, _db);

                //
                // ADICIONA REGRAS ENVIO DE DOCUMENTOS NATUREZAS DE OPERAÇÃO
                _db.TAB_RegrasEnvioDocumentosNaturezas.Add(RegrasEnvioDocumentosNaturezas);

                // With persisteEntidade false, the link is only added to _db. It reaches the
                // database on a later SaveChanges on that same context.
                if (persisteEntidade)
                    _db.SaveChanges();


                return RegrasEnvioDocumentosNaturezas;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rethrown as a new exception with the same message and
                // the original as inner exception. Other exception types pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
