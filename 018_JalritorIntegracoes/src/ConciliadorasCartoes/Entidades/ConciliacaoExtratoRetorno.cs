using System.Collections.Generic;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Entidades
{
    /// <summary>
    /// A reconciliation extract: the card sales (one per instalment) and, for Stone, the payouts of
    /// those instalments. Both lists start empty.
    /// </summary>
    public sealed class ConciliacaoExtratoRetorno
    {
        public List<TransacoesRetorno> TransacoesRetornos { get; set; } = new List<TransacoesRetorno>();

        public List<PagamentoStone> PagamentosStone { get; set; } = new List<PagamentoStone>();
    }
}
