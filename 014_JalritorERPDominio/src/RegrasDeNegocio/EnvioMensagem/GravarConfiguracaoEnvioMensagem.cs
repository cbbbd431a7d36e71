/*
 * Creates or updates a message-sending configuration from an MV_ConfiguracaoEnvioMensagem. Edit
 * decides whether a new entity is filled in or the stored row found by Cod is used. Every field is
 * then copied over, and the entity validates itself for that mode. It is then attached to the
 * context as added or modified. Saving is optional, so a caller can combine the change with others
 * on the same shared context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem
{
    public class GravarConfiguracaoEnvioMensagem
    {
        private DataBaseEntities db;
        public GravarConfiguracaoEnvioMensagem(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public TAB_ConfiguradorEnvioMensagem Gravar(MV_ConfiguracaoEnvioMensagem configuracaoEnvioMensagem, bool persisteEntidade)
        {
            // Used as it is only for inserts; an edit replaces it with the tracked row loaded by
            // Find.
            TAB_ConfiguradorEnvioMensagem configuracao = new TAB_ConfiguradorEnvioMensagem();

            TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Novo;

            try
            {
                if (configuracaoEnvioMensagem.Edit)
                {
                    tipoDeValidacao = TipoDeValidacao.Editar;
                    configuracao = db.TAB_ConfiguradorEnvioMensagem.Find(configuracaoEnvioMensagem.Cod);

                    if (configuracao == null)
                        throw new RegraDeNegocioException("Configuração de Envio de Mensagem não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }

                configuracao.CodEmpresas = configuracaoEnvioMensagem.CodEmpresas;
                configuracao.TipoProvedor = configuracaoEnvioMensagem.TipoProvedor;
                configuracao.Usuario = configuracaoEnvioMensagem.Usuario;
                configuracao.Senha = configuracaoEnvioMensagem.Senha;
                configuracao.TipoAmbiente = configuracaoEnvioMensagem.TipoAmbiente;
                configuracao.HabilitarEnvioSMSLongo = configuracaoEnvioMensagem.HabilitarEnvioSMSLongo;
                configuracao.TextoNota = configuracaoEnvioMensagem.TextoNota;
                configuracao.TextoRomaneio = configuracaoEnvioMensagem.TextoRomaneio;

                // Validation runs after the copy, so it sees the new values, and before attaching,
                // so a failed check adds nothing to the context.
                configuracao.Validar(tipoDeValidacao, db);

                if (configuracaoEnvioMensagem.Edit)
                    db.Entry(configuracao).State = EntityState.Modified;
                else
                    db.TAB_ConfiguradorEnvioMensagem.Add(configuracao);

                // When persisteEntidade is false, the change stays pending in db until SaveChanges
                // is called on the same context. The returned entity has no key from the database
                // yet.
                if (persisteEntidade)
                    db.SaveChanges();

                return configuracao;
            }
            catch (RegraDeNegocioException ex)
            {

                // Only RegraDeNegocioException is caught, and it is rethrown wrapped with the same
                // message. Any other exception passes through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
