/*
 * Carries stock and cost figures for a product in a company, with its group, TipoEstoque, minimum
 * stock and LocalEstoque.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class VIEW_ProdutosEstoque
    {
        public int CodProdutos { get; set; }
        public int CodProdutosGrupos { get; set; }
        public int CodEmpresas { get; set; }
        /// <summary>
        /// A byte code whose meanings are not defined in this class.
        /// </summary>
        public byte TipoEstoque { get; set; }
        public decimal EstoqueAtual { get; set; }
        public decimal Custo { get; set; }
        public decimal CustoMedio { get; set; }
        public decimal EstoqueMinimo { get; set; }
        /// <summary>
        /// The only nullable field here, so a product may have no recorded last purchase.
        /// </summary>
        public Nullable<System.DateTime> DataUltimaCompra { get; set; }
        public decimal CustoCotacaoLiquido { get; set; }
        public decimal CustoBaseAVista { get; set; }
        public string LocalEstoque { get; set; }
    }
}
