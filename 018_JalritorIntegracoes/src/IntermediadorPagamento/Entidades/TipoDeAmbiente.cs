using System.ComponentModel;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    /// <summary>
    /// Environment of the intermediary's API: test (homologation) or production.
    /// </summary>
    public enum TipoDeAmbiente
    {
        [Description("Homologação")]
        Homologacao = 1,
        [Description("Produção")]
        Producao = 2
    }
}
