/*
 * One row of the price query: product code, name, active flag and inactive label, plus a price and
 * a cost for each of twelve price-table slots, filled by matching SQL column aliases to these
 * property names.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.PrecosInsumos.Entidades
{
    public class MV_PrecosInsumos
    {
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public bool Ativo { get; set; }
        public string TextoInativo { get; set; }
        /// <summary>
        /// Slot n holds values for the n-th code in MV_Filtros.CodTabelas. Slots with no code are
        /// 0.
        /// </summary>
        public decimal Preco1 { get; set; }
        public decimal Custo1 { get; set; }
        public decimal Preco2 { get; set; }
        public decimal Custo2 { get; set; }
        public decimal Preco3 { get; set; }
        public decimal Custo3 { get; set; }
        public decimal Preco4 { get; set; }
        public decimal Custo4 { get; set; }
        public decimal Preco5 { get; set; }
        public decimal Custo5 { get; set; }
        public decimal Preco6 { get; set; }
        public decimal Custo6 { get; set; }
        public decimal Preco7 { get; set; }
        public decimal Custo7 { get; set; }
        public decimal Preco8 { get; set; }
        public decimal Custo8 { get; set; }
        public decimal Preco9 { get; set; }
        public decimal Custo9 { get; set; }
        public decimal Preco10 { get; set; }
        public decimal Custo10 { get; set; }
        public decimal Preco11 { get; set; }
        public decimal Custo11 { get; set; }
        public decimal Preco12 { get; set; }
        public decimal Custo12 { get; set; }


    }
}
