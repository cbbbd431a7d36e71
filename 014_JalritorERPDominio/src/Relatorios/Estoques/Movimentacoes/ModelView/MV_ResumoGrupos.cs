using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    /// <summary>
    /// Entries and exits summed per product group.
    /// </summary>
    [Serializable]
    public class MV_ResumoGrupos
    {
        public string Grupo { get; set; }
        public decimal QuantidadeEntrada { get; set; }
        public decimal QuantidadeSaida { get; set; }
        public decimal ValorEntrada { get; set; }
        public decimal ValorSaida { get; set; }
    }
}
