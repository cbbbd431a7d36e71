namespace Jalritor.ERP.Dominio.Relatorios.OrdemEntrega
{
    /// <summary>
    /// An item of the delivery order, as the report's query names its columns; the net unit price
    /// and table price come only when the below-table marking is on.
    /// </summary>
    public class MV_OrdemEntregaItem
    {
        public int CodNotas { get; set; }
        public int CodItem { get; set; }
        public int CodProdutos { get; set; }
        public string Referencia { get; set; }
        public string Produto { get; set; }
        public string ObservacoesNF { get; set; }
        public string Unidade { get; set; }
        public decimal ValorUnitarioLiquido { get; set; }
        public decimal? PrecoTabela { get; set; }
        public string Lote { get; set; }
        public string Familia { get; set; }
        public long? Pedido { get; set; }
        public string Local { get; set; }
        public decimal Quantidade { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal ValorTotal { get; set; }
        public decimal ValorDesconto { get; set; }
        public int CodRegrasPromocoes { get; set; }
        public string EAN { get; set; }
        public string Marca { get; set; }
        public decimal PesoLiquido { get; set; }
    }
}
