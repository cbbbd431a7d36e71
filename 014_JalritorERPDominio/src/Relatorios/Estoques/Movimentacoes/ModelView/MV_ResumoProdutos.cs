using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    /// <summary>
    /// Per product: entries and exits (quantity, unit and total value), weights, and whether its lots or grid are listed under it.
    /// </summary>
    [Serializable]
    public class MV_ResumoProdutos
    {
        public int CodProdutos { get; set; }
        public int? CodNotasItens { get; set; }
        public string Produto { get; set; }
        public string NCM { get; set; }
        public decimal QuantidadeEntrada { get; set; }
        public decimal ValorUnitarioEntrada { get; set; }
        public decimal ValorTotalEntrada { get; set; }
        public decimal QuantidadeSaida { get; set; }
        public decimal ValorUnitarioSaida { get; set; }
        public decimal ValorTotalSaida { get; set; }
        public decimal PesoLiquido { get; set; }
        public decimal PesoBruto { get; set; }
        public bool ExibirLotesEmResumoProdutos { get; set; }
    }
}
