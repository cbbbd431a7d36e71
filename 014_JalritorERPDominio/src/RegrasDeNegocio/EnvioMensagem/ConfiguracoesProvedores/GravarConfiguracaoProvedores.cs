/*
 * Inserts or updates a provider configuration from its view model. A positive Cod loads the
 * existing row for update, otherwise a new entity is created. Every descriptive and credential
 * field is then copied over, the entity is validated, and it is either marked modified or added.
 * SaveChanges runs only when asked, so several saves can share one context and commit together.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesProvedores.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesProvedores
{
    public class GravarConfiguracaoProvedores
    {
        private DataBaseEntities _db;

        public GravarConfiguracaoProvedores(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// When persisteEntidade is false, the change waits in the context given to the constructor
        /// until the caller saves it.
        /// </summary>
        public TAB_ConfiguradorProvedores Gravar(MV_ConfiguracaoProvedores mvConfiguracaoProvedores, bool persisteEntidade)
        {
            var entidade = new TAB_ConfiguradorProvedores();
            var tipoValidacao = TipoDeValidacao.Inclusao;

            try
            {
                // Cod 0 or negative means insert. A positive Cod that is not found stops the save
                // with a business-rule exception.
                if (mvConfiguracaoProvedores.Cod > 0)
                {
                    tipoValidacao = TipoDeValidacao.Atualizacao;
                    entidade = _db.TAB_ConfiguradorProvedores.Find(mvConfiguracaoProvedores.Cod);
                    if (entidade == null)
                        throw new RegraDeNegocioException("Configuração de provedor não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }

                // All fields are overwritten, including credentials. A null Senha or Token in the
                // view model replaces the stored value with null.
                entidade.Descricao = mvConfiguracaoProvedores.Descricao;
                entidade.TipoProvedor = mvConfiguracaoProvedores.TipoProvedor;
                entidade.TipoAmbiente = mvConfiguracaoProvedores.TipoAmbiente;
                entidade.Token = mvConfiguracaoProvedores.Token;
                entidade.Usuario = mvConfiguracaoProvedores.Usuario;
                entidade.Senha = mvConfiguracaoProvedores.Senha;
                entidade.HabilitarEnvioSMSLongo = mvConfiguracaoProvedores.EnvioSMSLongo;
                entidade.PhoneNumberId = mvConfiguracaoProvedores.PhoneNumberId;
                entidade.WhatsappBusinessId = mvConfiguracaoProvedores.WhatsappBusinessId;
                entidade.AccessToken = mvConfiguracaoProvedores.AccessToken;
                entidade.IdAplicativo = mvConfiguracaoProvedores.IdAplicativo;
                entidade.RespostaPadrao = mvConfiguracaoProvedores.RespostaPadrao;

                // Validation happens before the entity is attached, so a failure leaves the
                // context without this change.
                entidade.Validar(tipoValidacao, _db);
                // An entity loaded by Find is already tracked. Setting Modified marks all of its
                // scalar columns for update.
                if (mvConfiguracaoProvedores.Cod > 0)
                    _db.Entry(entidade).State = EntityState.Modified;
                else
                    _db.TAB_ConfiguradorProvedores.Add(entidade);

                if (persisteEntidade)
                    _db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are wrapped, keeping the message and the original
                // as the inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
