/*
 * Serves as the base class for the WhatsApp features. It extends WhatsAppBusinessClient, passing
 * the configuration derived from ParametrosWhatsapp to that constructor, and keeps the same
 * parameters for its own Graph API calls. Template create, edit, delete and list, plus the
 * two-step media upload, go through Comunicacao with a header built from AccessToken, and each
 * returns the raw response text. Every method catches exceptions and forwards their message to
 * TrataErro.GerarException; if control comes back from it, the method returns the empty string.
 * Message sending and the connectivity test use the inherited client instead.
 */
using Evvavex.Serialization.Json;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades;
using Jalritor.Util;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using WhatsappBusiness.CloudApi;

namespace Jalritor.Integracoes.Mensagens.Whatsapp
{
    public abstract class WhatsAppSevice : WhatsAppBusinessClient
    {
        #region[Propriedades]
        /// <summary>
        /// Every relative path in this class is appended to this base address, so the API version
        /// for all template and upload calls is fixed here.
        /// </summary>
        private const string _baseUrl = "https://graph.facebook.com/v18.0/";
        /// <summary>
        /// Kept from the constructor because the inherited client receives only the derived
        /// configuration, while these methods need the account id, application id and token
        /// directly.
        /// </summary>
        private readonly ParametrosWhatsapp _config;
        #endregion[Propriedades]

        #region[Construtor]
        public WhatsAppSevice(ParametrosWhatsapp parametros) : base(parametros.RetornaConfiguracoes())
        {
            _config = parametros;
        }
        #endregion[Construtor]

        #region[Métodos]        
        #region[Template de mensagens]
        public string CriarTemplateWhatsapp(string json)
        {
            string retorno = string.Empty;

            try
            {
                // Creation posts to the business account's message_templates collection.
                retorno = new Comunicacao(_baseUrl, $"{this._config.WhatsAppBusinessAccountId}/message_templates")
                    .asAuthenticationHeaderBaerer(this._config.AccessToken)
                    .PostJsonAsync(json);
            }
            catch (Exception er)
            {
                TrataErro.GerarException(er.Message);
            }

            return retorno;
        }

        public string EditarTemplateWhatsapp(string json, string idTemplate)
        {
            string retorno = string.Empty;

            try
            {
                // Editing posts to the template id itself rather than to the collection.
                retorno = new Comunicacao(_baseUrl, idTemplate)
                    .asAuthenticationHeaderBaerer(this._config.AccessToken)
                    .PostJsonAsync(json);
            }
            catch (Exception er)
            {
                TrataErro.GerarException(er.Message);
            }

            return retorno;
        }

        public string ExcluirTemplateWhatsapp(string idTemplate, string nomeTemplate)
        {
            var retorno = string.Empty;

            try
            {
                // Deletion targets the collection with both values in the query string as given.
                // For example, id 123 and name aviso give
                // {account}/message_templates?hsm_id=123&name=aviso.
                retorno = new Comunicacao(_baseUrl,
                          $"{this._config.WhatsAppBusinessAccountId}/message_templates?hsm_id={idTemplate}&name={nomeTemplate}")
                    .asAuthenticationHeaderBaerer(this._config.AccessToken)
                    .DeleteAsync();
            }
            catch (Exception er)
            {
                TrataErro.GerarException(er.Message);
            }

            return retorno;
        }

        public string ConsultarTemplatesWhatsapp()
        {
            var retorno = string.Empty;

            try
            {
                // Listing uses a GET on the same collection; ConsultarTemplates deserializes this
                // reply.
                retorno = new Comunicacao(_baseUrl,
                          $"{this._config.WhatsAppBusinessAccountId}/message_templates")
                    .asAuthenticationHeaderBaerer(this._config.AccessToken)
                    .GetAsync();
            }
            catch (Exception er)
            {
                TrataErro.GerarException(er.Message);
            }

            return retorno;
        }
        #endregion[Template de mensagens]

        #region[Mídia de upload]
        /// <summary>
        /// Second step of the upload: sends the bytes to the session id returned by
        /// CriarSessaoUpload. A file_offset of 0 starts the transfer at the file's first byte. This
        /// call uses the OAuth header form rather than Bearer.
        /// </summary>
        public string SalvarMidia(byte[] arquivo, string mediaType, string idSessaoUpload)
        {
            string retorno = string.Empty;
            List<ParameterHeader> cabecalho = new List<ParameterHeader>();
            cabecalho.Add(new ParameterHeader { Name = "file_offset", Value = "0" });

            try
            {
                retorno = new Comunicacao(_baseUrl, idSessaoUpload)
                    .asAuthenticationHeaderOAuth(this._config.AccessToken)
                    .asParameterHeader(cabecalho)
                    .asMediaType(mediaType)
                    .PostJsonAsync(arquivo);
            }
            catch (Exception er)
            {
                TrataErro.GerarException(er.Message);
            }

            return retorno;
        }

        /// <summary>
        /// First step of the upload: posts the file length in bytes and the media type to the
        /// application's uploads endpoint. It returns the raw reply, whose session id is what
        /// SalvarMidia expects.
        /// </summary>
        public string CriarSessaoUpload(string mediaType, int tamanhoArquivo)
        {
            string retorno = string.Empty;

            try
            {
                retorno = new Comunicacao(_baseUrl, $"{this._config.IdAplicativo}/uploads")
                    .asAuthenticationHeaderBaerer(this._config.AccessToken)
                    .PostJsonAsync(new MV_SessaoUpload()
                    {
                        file_length = tamanhoArquivo,
                        file_type = mediaType
                    }.SerializeObject());
            }
            catch (Exception er)
            {
                TrataErro.GerarException(er.Message);
            }

            return retorno;
        }
        #endregion[Mídia de upload]

        /// <summary>
        /// Calls the inherited profile lookup for the configured phone number id only to see
        /// whether it succeeds, and ignores the response. It returns true whenever control reaches
        /// the end, including after GerarException if that returns.
        /// </summary>
        public bool TestarComunicacao()
        {
            try
            {
                var response = base.GetBusinessProfileId(this._config.WhatsAppBusinessPhoneNumberId);
            }
            catch (Exception er)
            {
                TrataErro.GerarException(er.Message);
            }

            return true;
        }
        #endregion[Métodos]
    }

    /// <summary>
    /// Request body for CriarSessaoUpload; the property names serialize directly as the JSON keys
    /// file_length and file_type.
    /// </summary>
    public class MV_SessaoUpload
    {
        public int file_length { get; set; }
        public string file_type { get; set; }
    }   
}
