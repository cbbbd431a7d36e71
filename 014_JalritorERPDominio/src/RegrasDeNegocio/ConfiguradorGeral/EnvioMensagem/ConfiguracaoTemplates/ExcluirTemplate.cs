/*
 * Deletes a message template at the WhatsApp provider and then locally. The row is found and
 * validated first, and the provider deletion uses the template's own provider configuration. Its
 * components and the row are then removed through one context and saved together. A provider reply
 * that the template wasn't found is tolerated, so a template already gone remotely can still be
 * cleared locally.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes;
using System;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates
{
    using Integracoes = Jalritor.Integracoes;
    public class ExcluirTemplate
    {
        private readonly DataBaseEntities _db;

        public ExcluirTemplate(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codTemplates)
        {
            var template = _db.TAB_TemplatesMensagens.Find(codTemplates);
            if (template == null)
                throw new RegraDeNegocioException("Template não encontrado.");
            // Runs before any remote call, so a template that fails validation is left untouched
            // at the provider.
            template.Validar(TipoDeValidacao.Excluir, _db);

            var envioMensagem = new RegrasDeNegocio.EnvioMensagem.EnvioMensagem(TipoProvedor.Whatsapp, new RegrasDeNegocio.EnvioMensagem.Provedores.Entidades.ConfiguracoesEnvioMensagem(template.CodConfiguradorProvedores), null);
            try
            {               
                envioMensagem.ExcluirTemplate(new Integracoes.Mensagens.Whatsapp.Entidades.MV_ExcluirTemplate
                {
                    Id = template.IDTemplateWhatsapp,
                    Nome = template.Nome
                });
            }
            catch(RegraDeNegocioException ex)
            {
                // Any other provider error is rethrown with the same message, which stops the
                // method before any local row is removed.
                if (!ex.Message.Contains("wasn't found for this account"))
                    throw new RegraDeNegocioException(ex.Message);
            }
            catch (Exception ex)
            {
                if (!ex.Message.Contains("wasn't found for this account"))
                    throw new Exception(ex.Message);
            }

            //exclui todos os componentes pertencentes a esse template
            new ExcluirComponentes(_db).Excluir(codTemplates);
            
            _db.TAB_TemplatesMensagens.Remove(template);
            _db.SaveChanges();
        }
    }
}
