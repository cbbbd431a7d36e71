namespace Jalritor.ERP.Dominio.Relatorios.Estoques.CompraVendaEntregaFutura
{
    /// <summary>
    /// Per product: the quantity delivered (net of returned deliveries) and the quantity bought or
    /// sold for future delivery (net of returned balances).
    /// </summary>
    [System.Serializable]
    public class MV_ResumoProdutos
    {
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public decimal QuantidadeEntregue { get; set; }
        public decimal QuantidadeVendaFutura { get; set; }
        public string UnidadeProduto { get; set; }
    }
}
