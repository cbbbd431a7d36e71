using System.ComponentModel;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    /// <summary>
    /// What happened to a boleto at the intermediary: marked to be settled, settled, or reversed.
    /// </summary>
    public enum TipoDeOcorrencia
    {
        [Description("Marcado para liquidação")]
        MarcadoParaLiquidacao = 1,
        [Description("Liquidado")]
        Liquidado = 2,
        [Description("Estornado")]
        Estornado = 3
    }
}
