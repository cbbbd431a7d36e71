/*
 * Row shape shared by component lists and saves for order items and service-order products. Origem
 * tells GravarProdutosComponentes which module receives the row.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Entidades
{
    public class MV_ProdutosComponentes
    {
        /// <summary>
        /// Entity references marked internal, so they are reachable only inside this assembly and
        /// not by outside callers.
        /// </summary>
        internal TAB_PedidosItens TAB_PedidosItens { get; set; }
        internal TAB_OrdensServicosNewProdutos TAB_OrdensServicosNewProdutos { get; set; }

        public int Cod { get; set; }
        public int CodItens { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public decimal EstoqueDisponivel { get; set; }
        public byte ControlarGrade { get; set; }
        public byte ControlarLote { get; set; }
        public decimal Quantidade { get; set; }
        public string LoteGrade { get; set; }
        public bool Imprimir { get; set; }

        public Enumerados.Origem Origem { get; set; }
    }
}
