using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    /// <summary>
    /// A cost centre's share of an invoice (CodNotas, Valor, TipoNota: false entry, true exit) and, summed per centre, its entries and exits.
    /// </summary>
    [Serializable]
    public class MV_ResumoCentrosCusto
    {
        public int CodNotas { get; set; }
        public int CodCentrosCusto { get; set; }
        public int? CodSubCentrosCusto { get; set; }
        public string CentroCusto { get; set; }
        public string SubCentroCusto { get; set; }
        public bool TipoNota { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorEntrada { get; set; }
        public decimal ValorSaida { get; set; }
    }
}
