/*
 * Summary row holding a payment condition description and its decimal total.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    [Serializable]
    public class MV_ResumoCondicoesPagamento
    {
        public string DescricaoCondicao { get; set; }
        public decimal ValorTotalCondicao { get; set; }
    }
}
