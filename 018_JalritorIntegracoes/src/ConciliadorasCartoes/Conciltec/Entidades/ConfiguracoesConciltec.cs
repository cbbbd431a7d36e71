namespace Jalritor.Integracoes.ConciliadorasCartoes.Conciltec.Entidades
{
    /// <summary>
    /// Access to the reconciliation service: the API key, sent as it is stored.
    /// </summary>
    internal sealed class ConfiguracoesConciltec
    {
        public string ApiKey { get; set; }
    }
}
