namespace Jalritor.Integracoes.ConciliadorasCartoes.Conciltec.Model
{
    /// <summary>
    /// The service's error body: {"error": {"code": ..., "message": ...}}.
    /// </summary>
    internal class Error
    {
        public ErrorDetail error { get; set; }
    }

    internal class ErrorDetail
    {
        public string code { get; set; }
        public string message { get; set; }
    }
}
