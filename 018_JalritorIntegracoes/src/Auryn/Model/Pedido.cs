/*
 * Internal order shape in Model: unlike the Entidades Pedido it keeps valorTotal as a string,
 * carries status and payment details, an optional idVendedor and a single itens list.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Model
{
    class Pedido
    {
        /// <summary>
        /// Only itens is created here; entrega stays null until assigned.
        /// </summary>
        public Pedido()
        {
            itens = new List<Item>();
        }
        public int id { get; set; }
        public int idUsuario { get; set; }
        public int? idVendedor { get; set; }
        public int idParceiro { get; set; }
        public string nomeParceiro { get; set; }
        public DateTime criacao { get; set; }
        public string valorTotal { get; set; }
        public string tabelaDePreco { get; set; }
        public int idStatus { get; set; }
        public string status { get; set; }
        public string pagamento { get; set; }
        public object dataPagamento { get; set; }
        public string prazoProducao { get; set; }
        public int parcelas { get; set; }
        public Entrega entrega { get; set; }
        public List<Item> itens { get; set; }
    }
}
