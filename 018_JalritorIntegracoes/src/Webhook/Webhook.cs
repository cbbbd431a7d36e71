using System;
using System.Net;
using Jalritor.Integracoes.Bancos.Pix;
using Jalritor.Integracoes.CobrancaPix.Entidades;
using Jalritor.Util.API;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Webhook
{
    /// <summary>
    /// The Pix webhook of the configured key at a charge integrator: a client-credentials token
    /// from {URL}/oauth/token, then PUT or DELETE on {URL}/webhook/{ChavePix}.
    /// </summary>
    public class Webhook
    {
        private readonly Configuracao configuracao;

        public Webhook(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Registers url as the key's webhook. True once the integrator accepts it; a refusal
        /// throws with the integrator's message.
        /// </summary>
        public bool Registrar(string url)
        {
            string json = JsonConvert.SerializeObject(new { webhookUrl = url });
            Chamar(comunicacao => comunicacao.PutJsonAsync(json));
            return true;
        }

        /// <summary>
        /// Removes the key's webhook. True once the integrator accepts it; a refusal throws with
        /// the integrator's message.
        /// </summary>
        public bool Cancelar()
        {
            Chamar(comunicacao => comunicacao.DeleteAsync());
            return true;
        }

        private void Chamar(Func<Comunicacao, string> chamada)
        {
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            try
            {
                var comunicacao = new Comunicacao(configuracao.URL, "/webhook/" + configuracao.ChavePix, "")
                    .asAuthenticationHeaderBaerer(SolicitarToken())
                    .asCertificado(configuracao.Certificado);
                chamada(comunicacao);
            }
            catch (Exception ex)
            {
                throw new Exception(ErrosHelper.DesserializarErro(ex.Message));
            }
        }

        private string SolicitarToken()
        {
            return Pix.TokenClientCredentials(configuracao.URL, configuracao.ClientID, configuracao.ClientSecret,
                configuracao.Certificado, "webhook.read webhook.write");
        }
    }
}
