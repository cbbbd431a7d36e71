/*
 * Models the JSON body of the payment webhook: DadosRetornoWebhook holds created_at and a Data
 * object, whose Order supplies the order id and whose metadata supplies the card scheme and
 * authorization code.
 */
using Newtonsoft.Json;
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.POS.Stone.Entidades
{
    public class DadosRetornoWebhook
    {
       
        [JsonProperty(PropertyName = "10")]
        public String id { get; set; }
        public String created_at { get; set; }
       
        public Data data { get; set; }
        
       
    }

    public class Data
    {
        public String id { get; set; }
        public Order order { get; set; }
        public metadata metadata { get; set; }

    }

   
    public class Order
    {
        public String id { get; set; }
    }
    public class metadata
    {
        public String scheme_name { get; set; }
        public String authorization_code { get; set; }
    }


}
