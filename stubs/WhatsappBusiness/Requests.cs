// Stand-in for the WhatsappBusiness.CloudApi package (not served by NuGet here): the message
// requests 018's WhatsApp service builds, written as the Cloud API's JSON (text, and templates
// whose components carry text, document or image parameters).
using System.Collections.Generic;
using Newtonsoft.Json;

namespace WhatsappBusiness.CloudApi.Messages.Requests
{
    public abstract class MessageRequest
    {
        [JsonProperty("messaging_product")]
        public string MessagingProduct { get; private set; } = "whatsapp";

        [JsonProperty("recipient_type")]
        public string RecipientType { get; private set; } = "individual";

        [JsonProperty("to")]
        public string To { get; set; }

        [JsonProperty("type")]
        public abstract string Type { get; }
    }

    public class TextMessageRequest : MessageRequest
    {
        public override string Type => "text";

        [JsonProperty("text")]
        public WhatsAppText Text { get; set; }
    }

    public class WhatsAppText
    {
        [JsonProperty("preview_url")]
        public bool PreviewUrl { get; set; }

        [JsonProperty("body")]
        public string Body { get; set; }
    }

    public abstract class TemplateMessageRequest<TTemplate> : MessageRequest
    {
        public override string Type => "template";

        [JsonProperty("template")]
        public TTemplate Template { get; set; }
    }

    public abstract class MessageTemplate<TLanguage, TComponent>
    {
        [JsonProperty("name")]
        public string Name { get; set; }

        [JsonProperty("language")]
        public TLanguage Language { get; set; }

        [JsonProperty("components")]
        public List<TComponent> Components { get; set; }
    }

    public abstract class MessageLanguage
    {
        [JsonProperty("code")]
        public string Code { get; set; }
    }

    public abstract class MessageComponent<TParameter>
    {
        [JsonProperty("type")]
        public string Type { get; set; }

        [JsonProperty("parameters")]
        public List<TParameter> Parameters { get; set; }
    }

    public abstract class MessageParameter
    {
        [JsonProperty("type")]
        public string Type { get; set; }

        [JsonProperty("text", NullValueHandling = NullValueHandling.Ignore)]
        public string Text { get; set; }
    }

    public class TextTemplateMessageRequest : TemplateMessageRequest<TextMessageTemplate> { }
    public class TextMessageTemplate : MessageTemplate<TextMessageLanguage, TextMessageComponent> { }
    public class TextMessageLanguage : MessageLanguage { }
    public class TextMessageComponent : MessageComponent<TextMessageParameter> { }
    public class TextMessageParameter : MessageParameter { }

    public class DocumentTemplateMessageRequest : TemplateMessageRequest<DocumentMessageTemplate> { }
    public class DocumentMessageTemplate : MessageTemplate<DocumentMessageLanguage, DocumentMessageComponent> { }
    public class DocumentMessageLanguage : MessageLanguage { }
    public class DocumentMessageComponent : MessageComponent<DocumentMessageParameter> { }

    public class DocumentMessageParameter : MessageParameter
    {
        [JsonProperty("document", NullValueHandling = NullValueHandling.Ignore)]
        public Document Document { get; set; }
    }

    public class Document
    {
        [JsonProperty("link")]
        public string Link { get; set; }

        [JsonProperty("filename", NullValueHandling = NullValueHandling.Ignore)]
        public string Filename { get; set; }
    }

    public class ImageTemplateMessageRequest : TemplateMessageRequest<ImageMessageTemplate> { }
    public class ImageMessageTemplate : MessageTemplate<ImageMessageLanguage, ImageMessageComponent> { }
    public class ImageMessageLanguage : MessageLanguage { }
    public class ImageMessageComponent : MessageComponent<ImageMessageParameter> { }

    public class ImageMessageParameter : MessageParameter
    {
        [JsonProperty("image", NullValueHandling = NullValueHandling.Ignore)]
        public Image Image { get; set; }
    }

    public class Image
    {
        [JsonProperty("link")]
        public string Link { get; set; }
    }
}
