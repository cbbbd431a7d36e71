/*
 * Records one product price entry: price type, product and user codes, price, cost and date, all
 * optional. Virtual navigation properties point to the matching type, product and user rows.
 * Nothing here orders or validates entries, so a price history by date has to come from a query on
 * Data.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations;
    public class TAB_ProdutosPrecosMovimentacoes
    {
        [Key]
        public int Cod { get; set; }
        public Nullable<int> CodProdutosPrecosTipos { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<decimal> Preco { get; set; }
        public Nullable<System.DateTime> Data { get; set; }
        public Nullable<decimal> Custo { get; set; }
    
        public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
