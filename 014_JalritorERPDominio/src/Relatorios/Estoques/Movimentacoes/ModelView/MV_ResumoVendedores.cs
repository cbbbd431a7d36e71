/*
 * Holds entry and exit totals for each salesperson, keyed by both code and name. It is a plain
 * serializable holder with no logic, so any total left unset reads 0.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    /// <summary>
    /// Entries and exits summed per salesperson.
    /// </summary>
    [Serializable]
    public class MV_ResumoVendedores
    {
        public int CodVendedores { get; set; }
        public string Vendedor { get; set; }
        public decimal QuantidadeEntrada { get; set; }
        public decimal QuantidadeSaida { get; set; }
        public decimal ValorEntrada { get; set; }
        public decimal ValorSaida { get; set; }
    }
}
