/*
 * Describes one quoted item of a purchase order as exchanged with an external supplier.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Externo.Precos.Entidades
{
    public class MV_Precos
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public int CodOrdemCompra { get; set; }
        public string Referencia { get; set; }
        public string Marca { get; set; }
        public string Descricao { get; set; }
        public string Observacao { get; set; }         
        public string UnidadeMedida { get; set; }
        public decimal Quantidade { get; set; }            
        public decimal ValorTotal { get; set; }
        public string NomeArquivo { get; set; }

        #region Cotação de compra por acesso externo

        /// <summary>
        /// GravarPrecos copies these fields, plus Observacao, onto the external price row; it does
        /// not copy the fields above this region. CodOrdemCompraAcessoExterno ties the price to the
        /// supplier's access link, and CodOrdemCompraItens ties it to the order item.
        /// </summary>
        public int CodOrdemCompraAcessoExterno { get; set; }
        public int CodOrdemCompraItens { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal? DescontoPercentual { get; set; }
        public decimal? DescontoUnitario { get; set; }
        public decimal? IPI { get; set; }
        public decimal? ST { get; set; }
        public decimal? ICMS { get; set; }
        public string NCM { get; set; }

        #endregion
    }
}
