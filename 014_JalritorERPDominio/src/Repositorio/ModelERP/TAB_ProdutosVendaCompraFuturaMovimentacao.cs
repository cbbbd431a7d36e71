/*
 * Records one movement against a future sale or purchase of products. It ties the movement to a
 * note, a note item, a product and an origin product. Every reference, the date, the byte type and
 * the quantity are nullable.
 */
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ProdutosVendaCompraFuturaMovimentacao
    {
        public int Cod { get; set; }
        public Nullable<int> CodProdutosVendaCompraFutura { get; set; }
        public Nullable<int> CodNotas { get; set; }
        public Nullable<int> CodNotasItens { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public Nullable<int> CodProdutosOrigem { get; set; }
        public Nullable<System.DateTime> DataEmissao { get; set; }
        public Nullable<byte> Tipo { get; set; }
        public Nullable<decimal> Quantidade { get; set; }
        public string Situacao { get; set; }
    }
}
