using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    /// <summary>
    /// Quantity, entries and exits summed per operation nature.
    /// </summary>
    [Serializable]
    public class MV_ResumoNaturezas
    {
        public int CodNatureza { get; set; }
        public string Natureza { get; set; }
        public decimal Quantidade { get; set; }
        public decimal ValorEntrada { get; set; }
        public decimal ValorSaida { get; set; }
    }
}
