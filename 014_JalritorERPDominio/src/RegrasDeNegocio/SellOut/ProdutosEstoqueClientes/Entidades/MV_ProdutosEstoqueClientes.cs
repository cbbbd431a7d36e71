// A customer's informed stock of a product, as GravarProdutosEstoqueClientes records it.
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.SellOut.ProdutosEstoqueClientes.Entidades
{
    public class MV_ProdutosEstoqueClientes
    {
        /// <summary>
        /// Used only when Edit is true, to find the stored row.
        /// </summary>
        public int Cod { get; set; }
        public int CodClientes { get; set; }
        /// <summary>
        /// Gravar reads only the codes; this and TAB_Produtos are not copied there.
        /// </summary>
        public TAB_Clientes TAB_Clientes { get; set; }
        public int CodProdutos { get; set; }
        public TAB_Produtos TAB_Produtos { get; set; }
        public DateTime DataCriacao { get; set; }
        /// <summary>
        /// Copied as is, so null stays null in the stored row.
        /// </summary>
        public decimal? Quantidade { get; set; }
        public bool Edit { get; set; }
    }
}
