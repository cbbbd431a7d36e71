/*
 * Same shape as MV_ResumoCategoriaProdutos, but keyed by GrupoSimilaridade, with decimal entry and
 * exit quantity and value totals.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    [Serializable]
    public class MV_ResumoGrupoSimilaridade
    {
        public string GrupoSimilaridade { get; set; }
        public decimal QuantidadeEntrada { get; set; }
        public decimal QuantidadeSaida { get; set; }
        public decimal ValorEntrada { get; set; }
        public decimal ValorSaida { get; set; }
    }
}
