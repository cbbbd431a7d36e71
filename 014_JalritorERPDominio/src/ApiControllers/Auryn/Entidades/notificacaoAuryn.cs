namespace Jalritor.ERP.Dominio.ApiControllers.Auryn
{
    /// <summary>
    /// Body of the order platform's notification: the API token to validate and the order to import.
    /// </summary>
    public class notificacaoAuryn
    {
        public string token { get; set; }
        public int idOrdem { get; set; }
    }
}
