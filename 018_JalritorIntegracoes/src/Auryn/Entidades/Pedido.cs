/*
 * Order as held in Entidades: header fields, a decimal ValorTotal, delivery, customer, and
 * separate lists for plain, book and print products plus PedidoItem references.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Entidades
{
    /// <summary>
    /// Links an order line to a product by code and a TipoProduto string.
    /// </summary>
    public class PedidoItem
    {
        public int CodProduto { get; set; }
        public string TipoProduto { get; set; }
    }

    public class Pedido
    {
        /// <summary>
        /// Builds Entrega, Cliente and all four lists up front, so a new Pedido can be filled
        /// without null checks; Entrega.ListaEndereco itself is still null.
        /// </summary>
        public Pedido()
        {
            this.Entrega = new Entrega();
            cliente = new Cliente();
            listaProduto = new List<Produto>();
            listaProdutoLivro = new List<ProdutoLivro>();
            listaProdutoImpressao = new List<ProdutoImpressao>();
            listaPedidoItens = new List<PedidoItem>();
        }

        public int CodPedido { get; set; }
        public DateTime DataCriacao { get; set; }
        public int CodAurynClientes { get; set; }
        public string DescricaoAurynCliente { get; set; }
        public int IdUsuario { get; set; }
        public int IdParceiroAuryn { get; set; }
        public string NomeParceiroAuryn { get; set; }
        /// <summary>
        /// Decimal here, while the product valorTotal fields are strings.
        /// </summary>
        public decimal ValorTotal { get; set; }
        public string TabelaDePreco { get; set; }
        public Entrega Entrega { get; set; }
        public Cliente cliente { get; set; }
        public List<Produto> listaProduto { get; set; }
        public List<ProdutoLivro> listaProdutoLivro { get; set; }
        public List<ProdutoImpressao> listaProdutoImpressao { get; set; }
        public List<PedidoItem> listaPedidoItens { get; set; }
        public int CodFuncionario { get; set; }
        public string Pagamento { get; set; }
    }
}
