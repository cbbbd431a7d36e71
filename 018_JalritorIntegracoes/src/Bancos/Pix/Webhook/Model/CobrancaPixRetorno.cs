/*
 * JSON shapes for Pix webhooks. RequestCadastro is the body that registers a webhook URL. Webhook,
 * with its Pix, Pagador, ComponentesValor and Original classes, describes an incoming
 * notification, which can carry both a list of payments and top-level txid, value, time and payer
 * fields; amounts are strings throughout.
 */
using System.Collections.Generic;
using System;

namespace Jalritor.Integracoes.Bancos.Pix.Webhook.Model
{
    public class ComponentesValor
    {
        public Original original { get; set; }
    }

    public class Original
    {
        public string valor { get; set; }
    }

    public class Pagador
    {
        public string cpf { get; set; }
        public string cnpj { get; set; }
        public string nome { get; set; }
    }

    public class Pix
    {
        public string endToEndId { get; set; }
        public string txid { get; set; }
        public string valor { get; set; }
        public ComponentesValor componentesValor { get; set; }
        public string chave { get; set; }
        /// <summary>
        /// Typed DateTime, so Newtonsoft parses the timestamp text while deserializing.
        /// </summary>
        public DateTime horario { get; set; }
        public string infoPagador { get; set; }
        public Pagador pagador { get; set; }
    }

    class RequestCadastro
    {
        public string webhookUrl { get; set; }
    }


    public class Webhook
    {
        public List<Pix> pix { get; set; }
        public string txid { get; set; }
        public string valor { get; set; }
        public DateTime horario { get; set; }
        public Pagador pagador { get; set; }
        public string endToEndId { get; set; }
    }


}
