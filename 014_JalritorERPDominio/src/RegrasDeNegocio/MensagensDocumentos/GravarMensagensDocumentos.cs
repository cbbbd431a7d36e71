/*
 * Inserts or updates a document message from its view model. The Edit flag chooses between a fresh
 * entity and the stored one, then the four fields are copied. The entity validates itself for the
 * matching operation and is then added or marked modified. Saving can be deferred, so a caller
 * sharing the context can commit several changes together.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MensagensDocumentos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MensagensDocumentos
{
    public class GravarMensagensDocumentos
    {
        private DataBaseEntities _db;

        public GravarMensagensDocumentos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_MensagensDocumentos Gravar(MV_MensagensDocumentos mensagensDocumentos, bool persisteEntidade)
        {
            try
            {
                TAB_MensagensDocumentos entidade = new TAB_MensagensDocumentos();

                TipoDeValidacao tipoValidacao = TipoDeValidacao.Incluir;

                if (mensagensDocumentos.Edit)
                {
                    entidade = _db.TAB_MensagensDocumentos.Find(mensagensDocumentos.Cod);

                    if (entidade == null)
                        throw new RegraDeNegocioException("Mensagem de documentos não encontrada, não foi possível realizar a atualização.");

                    tipoValidacao = TipoDeValidacao.Alterar;
                }

                // Cod is not copied; on update the loaded row already carries it.
                entidade.Descricao = mensagensDocumentos.Descricao;
                entidade.Finalidade = mensagensDocumentos.Finalidade;
                entidade.CodigoGiaVA = mensagensDocumentos.CodigoGiaVA;
                entidade.CodigoGiaVB = mensagensDocumentos.CodigoGiaVB;

                // Validation sees the new values, and a throw here skips adding and saving.
                entidade.Validar(tipoValidacao, _db);

                if (mensagensDocumentos.Edit)
                    _db.Entry(entidade).State = EntityState.Modified;
                else
                    _db.TAB_MensagensDocumentos.Add(entidade);

                // With false, the change stays only in the context until SaveChanges is called on
                // it.
                if (persisteEntidade)
                    _db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows with the same message and keeps the first exception as the inner one.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
