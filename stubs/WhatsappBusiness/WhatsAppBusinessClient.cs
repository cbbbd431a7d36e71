// Stand-in for the WhatsappBusiness.CloudApi package (not served by NuGet here): the client
// calls 018's WhatsApp service makes. Each sends the request the service built, as JSON with the
// account's bearer token, to the Cloud API (its address comes from the application setting
// "WhatsAppCloudApiUrl", so a run can point it at this machine) and reads the answer; an error
// status is raised as WhatsappBusinessException carrying the error body.
using System;
using System.Configuration;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using Newtonsoft.Json;
using WhatsappBusiness.CloudApi.Configurations;
using WhatsappBusiness.CloudApi.Messages.Requests;
using WhatsappBusiness.CloudApi.Response;

namespace WhatsappBusiness.CloudApi
{
    public class WhatsappBusinessException : Exception
    {
        public WhatsappBusinessException(string message, int statusCode) : base(message)
        {
            StatusCode = statusCode;
        }

        public int StatusCode { get; private set; }
    }

    public class WhatsAppBusinessClient
    {
        private const string UrlPadrao = "https://graph.facebook.com/v18.0/";
        private readonly WhatsAppBusinessCloudApiConfig _config;

        public WhatsAppBusinessClient(WhatsAppBusinessCloudApiConfig config)
        {
            _config = config;
        }

        private static string UrlBase
        {
            get
            {
                string url = ConfigurationManager.AppSettings["WhatsAppCloudApiUrl"];
                url = string.IsNullOrWhiteSpace(url) ? UrlPadrao : url;
                return url.EndsWith("/") ? url : url + "/";
            }
        }

        public WhatsAppResponse SendTextMessage(TextMessageRequest textMessage)
        {
            return EnviarMensagem(textMessage);
        }

        public WhatsAppResponse SendTextMessageTemplate(TextTemplateMessageRequest textTemplateMessageRequest)
        {
            return EnviarMensagem(textTemplateMessageRequest);
        }

        public WhatsAppResponse SendDocumentAttachmentTemplateMessage(DocumentTemplateMessageRequest documentTemplateMessageRequest)
        {
            return EnviarMensagem(documentTemplateMessageRequest);
        }

        public WhatsAppResponse SendImageAttachmentTemplateMessage(ImageTemplateMessageRequest imageTemplateMessageRequest)
        {
            return EnviarMensagem(imageTemplateMessageRequest);
        }

        public BusinessProfileResponse GetBusinessProfileId(string phoneNumberId)
        {
            string resposta = Enviar(HttpMethod.Get, phoneNumberId + "/whatsapp_business_profile", null);
            return JsonConvert.DeserializeObject<BusinessProfileResponse>(resposta);
        }

        private WhatsAppResponse EnviarMensagem(MessageRequest mensagem)
        {
            string json = JsonConvert.SerializeObject(mensagem, new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore });
            string resposta = Enviar(HttpMethod.Post, _config.WhatsAppBusinessPhoneNumberId + "/messages", json);
            return JsonConvert.DeserializeObject<WhatsAppResponse>(resposta);
        }

        private string Enviar(HttpMethod metodo, string caminho, string json)
        {
            using (var client = new HttpClient())
            using (var requisicao = new HttpRequestMessage(metodo, UrlBase + caminho))
            {
                requisicao.Headers.Authorization = new AuthenticationHeaderValue("Bearer", _config.AccessToken);
                if (json != null)
                    requisicao.Content = new StringContent(json, Encoding.UTF8, "application/json");

                using (HttpResponseMessage resposta = client.SendAsync(requisicao).GetAwaiter().GetResult())
                {
                    string corpo = resposta.Content.ReadAsStringAsync().GetAwaiter().GetResult();
                    if (!resposta.IsSuccessStatusCode)
                        throw new WhatsappBusinessException(corpo, (int)resposta.StatusCode);
                    return corpo;
                }
            }
        }
    }
}
