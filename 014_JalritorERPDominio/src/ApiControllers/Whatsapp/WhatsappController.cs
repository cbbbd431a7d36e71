/*
 * Web API controller for WhatsApp webhooks. It exposes a verification GET that echoes
 * hub.challenge, and holds private helpers over one audited database context. The helpers compare
 * phone numbers, check the shape of a template-status payload, map event strings to StatusTemplate
 * and test for recent outgoing messages. JsonErroWhatsapp pairs a raw JSON string with the local
 * time it was captured.
 */
using System;
using System.Data.Entity;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web.Http;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.ApiControllers.TokenApi;
using Jalritor.ERP.Dominio.ApiControllers.Whatsapp.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Whatsapp
{
    [RoutePrefix("api/whatsapp/webhooks")]
    public class WhatsappController : ApiController
    {
        private readonly DataBaseEntities _db;

        public WhatsappController()
        {
            // Each controller instance opens its own context and attaches an auditing context
            // built from Conn's SQL connection string.
            _db = new DataBaseEntities(true);
            _db.Auditoria = new ContextAuditoria(new Conn(true, true).StrSQL);
        }

        [HttpGet]
        [Route("verificacao")]
        public IHttpActionResult ConfigureWhatsAppMessageWebhook([FromUri(Name = "hub.mode")] string hubMode,
            [FromUri(Name = "hub.challenge")] int hubChallenge,
            [FromUri(Name = "hub.verify_token")] string hubVerifyToken)
        {
            // Answers the subscription handshake by returning the challenge value as the response
            // body.
            return Ok(hubChallenge);
        }

        /// <summary>
        /// Normalises the webhook number, then strips qualifying 9s from both numbers before
        /// comparing. For example, "+55 (11) 98765-4321" becomes "5511987654321" and then
        /// "551187654321", which equals a stored "551187654321". Only the webhook number is reduced
        /// to digits; the stored one is compared as given.
        /// </summary>
        private bool TrataNumeroTelefoneCliente(string numeroRetornoWebhook, string numeroEnviadoPrimeiraVez)
        {
            //Limpeza do número retornado pelo webhook
            numeroRetornoWebhook = numeroRetornoWebhook.SomenteNumeros();

            //Adicionar o código do país ao numero, caso o número retornado pelo webhook não seja compatível
            var verificaRegisto = new Regex(@"^55\d{10,11}$");
            // "11987654321" fails the pattern and becomes "5511987654321"; any number without 55
            // and 10–11 digits after it gets the prefix.
            if(!verificaRegisto.IsMatch(numeroRetornoWebhook)) numeroRetornoWebhook = "55" + numeroRetornoWebhook;

            //Remove o nove do número do retorno da api antes de realizar a comparação com o numero armazenado na base
            string padralRegisto = @"(?<=\d)9(?=\d{4})";
            // Every 9 with a digit before it and at least four digits after it is removed, not
            // only the mobile ninth digit.
            var numeroRetornoWebhookFormatado = Regex.Replace(numeroRetornoWebhook, padralRegisto, "");
            var numeroEnviadoPrimeiraVezFormatado = Regex.Replace(numeroEnviadoPrimeiraVez, padralRegisto, "");

            return numeroRetornoWebhookFormatado == numeroEnviadoPrimeiraVezFormatado;
        }

        /// <summary>
        /// Checks only entry[0] and its changes[0], in order, throwing RegraDeNegocioException with
        /// an empty message at the first failure.
        /// </summary>
        private void ValidarDados(DadosRetornoWebhookTemplate dados)
        {
            if(!dados.entry.Any()) throw new RegraDeNegocioException("");
            if(dados?.entry[0].changes == null) throw new RegraDeNegocioException("");
            if(!dados.entry[0].changes.Any()) throw new RegraDeNegocioException("");
            if(string.IsNullOrWhiteSpace(dados.entry[0].changes[0]?.value?.message_template_id)) throw new RegraDeNegocioException("");
        }

        /// <summary>
        /// Matching is exact and case-sensitive. PENDING_DELETION, null and any unlisted event fall
        /// through to EmAnalise.
        /// </summary>
        private StatusTemplate RetornaStatus(string evento)
        {
            switch (evento)
            {
                case "APPROVED":
                    return StatusTemplate.AtivoQualidadePendente;
                case "REJECTED":
                    return StatusTemplate.Rejeitado;
                case "FLAGGED":
                    return StatusTemplate.AtivoQualidadeBaixa;
                case "PAUSED":
                    return StatusTemplate.Pausado;
                case "PENDING_DELETION":
                    break;
            }

            return StatusTemplate.EmAnalise;
        }

        /// <summary>
        /// True when no message with MensagemRecebida false was sent through a provider with this
        /// PhoneNumberId during the last 24 hours, measured by the local clock. The ordering only
        /// chooses which row FirstOrDefault returns; the result is just compared with null.
        /// </summary>
        private bool VerificaJanelaAtendimento(string phoneNumberId)
        {
            var dataLimite = DateTime.Now.AddDays(-1);
            return _db.TAB_MensagensProvedores.AsNoTracking()
                    .Join(_db.TAB_ConfiguradorProvedores,
                        mensagens => mensagens.CodConfiguradorProvedores,
                        provedor => provedor.Cod,
                        (mensagens, provedor) => new {mensagens, provedor})
                    .Where(h => h.provedor.PhoneNumberId == phoneNumberId &&
                                h.mensagens.MensagemRecebida == false &&
                                h.mensagens.DataEnvio > dataLimite)
                    .OrderByDescending(h => h.mensagens.DataEnvio)
                    .Select(h => h.mensagens)
                    .FirstOrDefault() ==
                   null;
        }

        public class JsonErroWhatsapp
        {
            /// <summary>
            /// The timestamp is taken from the local clock at construction.
            /// </summary>
            public JsonErroWhatsapp(string json)
            {
                HorarioMensagem = DateTime.Now;
                JsonMensagem = json;
            }
            
            public DateTime HorarioMensagem { get; set; }
            
            public string JsonMensagem { get; set; }
        }
    }
}
