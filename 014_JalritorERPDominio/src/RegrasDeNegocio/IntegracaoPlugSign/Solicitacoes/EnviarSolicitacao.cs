/*
 * Sends signature requests through the PlugSign integration and notifies their recipients over
 * WhatsApp. Enviar passes a request and token straight to PlugSign and rethrows any failure as a
 * RegraDeNegocioException. EnviarSolicitacaoAssinaturaWhatsApp loads the message template and the
 * tag mappings once. Then, for each request, it builds the template components by replacing the
 * signature-link tag in each mapped value and sends one message to that request's recipients. The
 * field configuracoesPlugSign is shared state: the loop resets it for each request before
 * MontaMensagemWhatsApp reads it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.DePara;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.PlugSign.Solicitacoes.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Solicitacoes
{
    using Integracoes = Jalritor.Integracoes;
    public class EnviarSolicitacao
    {
        private DataBaseEntities db;
        /// <summary>
        /// Has no value until the WhatsApp loop sets it, so MontaMensagemWhatsApp only works when
        /// called from inside that loop.
        /// </summary>
        Integracoes.PlugSign.Entidades.ConfiguracoesPlugSign configuracoesPlugSign;

        public EnviarSolicitacao(DataBaseEntities db)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public Integracoes.PlugSign.Solicitacoes.Entidades.SolicitacaoAssinatura Enviar(Integracoes.PlugSign.Solicitacoes.Entidades.SolicitacaoAssinatura solicitacaoAssinatura, string token)
        {
            try
            {
                return new Integracoes.PlugSign.PlugSign().EnviarSolicitacaoAssinatura(solicitacaoAssinatura, token);
            }
            catch (Exception err)
            {
                throw new RegraDeNegocioException(err.Message, err.InnerException);
            }
        }

        public void EnviarSolicitacaoAssinaturaWhatsApp(Integracoes.PlugSign.Solicitacoes.Entidades.SolicitacaoAssinatura solicitacaoAssinatura, 
            AssinaturaEletronica.Entidades.MV_AssinaturaEletronicaConfiguracoes configuracao)
        {
            // An unset template code becomes 0, and the method then returns without sending
            // anything; the provider code below is checked the same way.
            int codTemplateMensagem = configuracao.CodTemplatesMensagens.GetValueOrDefault();
            if (codTemplateMensagem == 0)
                return;

            int codConfiguradorProvedores = configuracao.CodConfiguradorProvedores.GetValueOrDefault();
            if (codConfiguradorProvedores == 0)
                return;

            var template = new ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.PesquisarTemplate(db).PesquisarDadosConfigEnvioMensagem(codTemplateMensagem);

            var parametros = new Integracoes.Mensagens.Entidades.ParametrosEnvioMensagem();

            // Sorted by template component name, so the components built from these mappings
            // inside the loop follow that order.
            var consultaDePara = new AssinaturaEletronica.DePara.ConsultarDePara(db).Consultar(configuracao.Cod, configuracao.TipoDocumentoIntegrar)
                .OrderBy(x => x.NomeComponenteTemplate)
                .Select(  x => new { x.ValorTag, x.NomeComponenteTemplate }).ToList();

            parametros.ConteudoMensagem = template.Exemplo;

            parametros.Whatsapp = new Integracoes.Mensagens.Whatsapp.Entidades.ConfiguracoesWhatsapp();
            parametros.Whatsapp.NomeTemplate = template.Nome;
            parametros.Whatsapp.CodTemplatesMensagens = template.CodTemplatesMensagens;
            parametros.Whatsapp.CodConfiguradorProvedores = template.CodConfiguradorProvedores;
            parametros.Whatsapp.EnviarDocumento = false;
            parametros.Whatsapp.MIMEType = "application/pdf";

            foreach (var sol in solicitacaoAssinatura.Solicitacoes)
            {
                // Set before the components are built, because MontaMensagemWhatsApp reads its
                // UrlSolicitacaoAssinatura.
                configuracoesPlugSign = new Integracoes.PlugSign.Entidades.ConfiguracoesPlugSign();
                configuracoesPlugSign.ChaveDocumento = sol.ChaveDocumento;
                configuracoesPlugSign.ChaveSolicitacaoAssinatura = sol.ChaveSolicitacaoAssinatura;

                // Rebuilt for each request because the link depends on that request; the same
                // parametros object is reused, so each field set in the loop overwrites the
                // previous request's value.
                parametros.Whatsapp.ComponentesTemplate = consultaDePara.Select(x => MontaMensagemWhatsApp(x.ValorTag)).ToList();

                parametros.OrigemContato = Util.OrigemContato.Avulso;
                parametros.TelefoneDestinatario = sol.Destinatarios;

                try
                {
                    // The provider settings come from the configuration's provider code, which
                    // already passed the zero check above.
                    var envioMensagem = new EnvioMensagem.EnvioMensagem(Util.TipoProvedor.Whatsapp, new EnvioMensagem.Provedores.Entidades.ConfiguracoesEnvioMensagem(configuracao.CodConfiguradorProvedores.GetValueOrDefault()), null);
                    envioMensagem.EnviarMensagem(parametros);
                }
                catch (RegraDeNegocioException)
                {
                    // A business-rule failure for one request moves on to the next request; other
                    // exception types propagate and end the loop.
                    continue;
                }
            }
        }

        private string MontaMensagemWhatsApp(string textoFinal)
        {           
            // A null link becomes an empty string, so the tag is removed. For example, "Assine em
            // [link_solicitacao_assinatura_eletronica]" with no link becomes "Assine em ".
            TrocarTag(ref textoFinal, "[link_solicitacao_assinatura_eletronica]", configuracoesPlugSign.UrlSolicitacaoAssinatura ?? String.Empty);

            return textoFinal;
        }

        private void TrocarTag(ref string texto, string tag, string valor)
        {
            // Replaces every occurrence of the tag; texto is passed by ref, so the caller's
            // variable receives the result.
            texto = texto.Replace(tag, valor);
        }
    }
}
