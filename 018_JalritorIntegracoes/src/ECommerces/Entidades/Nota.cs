/*
 * An invoice with its number, series, access key, value, DANFE XML and the orders it covers in
 * Pedidos; IntegradoEcommerce, MensagemErro and Excluir carry its sync state.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class Nota
    {
        public Nota()
        {
            Pedidos = new List<NotaPedido>();
        }

        //Nota
        public int CodNotas { get; set; }
        public string CodNotasIntegracao { get; set; }
        public DateTime DataEmissao { get; set; }
        public Int64 Numero { get; set; }
        public string Serie { get; set; }
        public decimal Valor { get; set; }
        public string Chave { get; set; }
        public string Xml_Danfe { get; set; }
        public List<NotaPedido> Pedidos { get; set; }
        public bool? IntegradoEcommerce { get; set; }
        public string MensagemErro { get; set; }
        public bool Excluir { get; set; }
        /// <summary>
        /// Returns the CodPedidosEcommerce of the first order in Pedidos, or null when the list is
        /// empty; if Pedidos were set to null, Select would throw, and the constructor's empty list
        /// prevents that.
        /// </summary>
        public string CodPedidosEcommerce
        {
            get
            {
                return Pedidos.Select(x => x.CodPedidosEcommerce).FirstOrDefault();
            }
        }
    }

    public class NotaPedido
    {
        public string CodPedidosEcommerce { get; set; }
        public decimal Valor { get; set; }


    }
}
