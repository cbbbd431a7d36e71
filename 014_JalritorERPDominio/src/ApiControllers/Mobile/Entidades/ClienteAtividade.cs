namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A customer activity (line of business) as the mobile app reads it.
    /// </summary>
    public class ClienteAtividade
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
