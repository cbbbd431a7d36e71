/*
 * Inserts or updates one integration row. The path depends on Cod: a value above zero loads and
 * edits the existing row, and zero or less creates a new one. The parent is linked through the
 * navigation object when the caller supplies one, as GravarTipoAplicacao does for a parent not yet
 * saved; otherwise it is linked through CodTiposAplicacaoAgrotoxicos. PersisteEntidade lets a
 * caller batch several rows into its own SaveChanges.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao
{
    public class GravarTiposAplicacaoIntegracoes
    {
        private DataBaseEntities _db;

        public GravarTiposAplicacaoIntegracoes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Método que realiza o cadastro ou alteração de uma integração de um tipo de aplicação
        /// </summary>
        /// <param name="tiposAplicacaoIntegracoes">Entidade de tratamento dos dados para a transição</param>        
        public agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes Gravar(TiposAplicacaoIntegracoes tiposAplicacaoIntegracoes, bool PersisteEntidade)
        {
            try
            {
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;
                var objAgrotoxicosIntegracao = new agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes();

                // Verifica se for Edição...
                if (tiposAplicacaoIntegracoes.Cod > 0)
                {
                    // Seleciona o objeto do banco
                    objAgrotoxicosIntegracao = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes.Find(tiposAplicacaoIntegracoes.Cod);
                    // For example, if Cod 7 was deleted since the search, Find returns null and
                    // the user is asked to search again.
                    if (objAgrotoxicosIntegracao == null)
                        throw new RegraDeNegocioException("Cadastro da Integração não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    // Altera o tipo de validação
                    tipoDeValidacao = TipoDeValidacao.Editar;
                }


                // Atualiza o objeto selecionado
                if (tiposAplicacaoIntegracoes.agrotoxico_TAB_TiposAplicacaoAgrotoxicos != null)
                    objAgrotoxicosIntegracao.agrotoxico_TAB_TiposAplicacaoAgrotoxicos = tiposAplicacaoIntegracoes.agrotoxico_TAB_TiposAplicacaoAgrotoxicos;
                else
                    objAgrotoxicosIntegracao.CodTiposAplicacaoAgrotoxicos = tiposAplicacaoIntegracoes.CodTiposAplicacaoAgrotoxicos;

                objAgrotoxicosIntegracao.TipoIntegracao = tiposAplicacaoIntegracoes.TipoIntegracao;
                objAgrotoxicosIntegracao.CodigoIntegracao = tiposAplicacaoIntegracoes.CodigoIntegracao;
                // The description is copied as is, null included;
                // ConsultarTiposAplicacaoIntegracoes then shows the integration code in its place.
                objAgrotoxicosIntegracao.Descricao = tiposAplicacaoIntegracoes.Descricao;

                // Validation runs before Add, so a failed insert is never registered with the
                // context.
                objAgrotoxicosIntegracao.Validar(tipoDeValidacao, _db);

                // Se a operação for de Edição
                if (tipoDeValidacao == TipoDeValidacao.Editar)
                    _db.Entry(objAgrotoxicosIntegracao).State = System.Data.Entity.EntityState.Modified;
                else // Se operação for de cadastro
                    _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes.Add(objAgrotoxicosIntegracao);

                // With false, the row stays tracked as added or modified but is not written; the
                // caller must call SaveChanges on the same context.
                if (PersisteEntidade)
                    _db.SaveChanges();

                // The row returned is the one this context tracks, so the caller can keep working
                // with it in the same unit of work.
                return objAgrotoxicosIntegracao;
            }
            catch (RegraDeNegocioException error)
            {
                // Business errors are rewrapped with the same message and the original as the
                // inner exception.
                throw new RegraDeNegocioException(error.Message, error);
            }
        }
    }
}
