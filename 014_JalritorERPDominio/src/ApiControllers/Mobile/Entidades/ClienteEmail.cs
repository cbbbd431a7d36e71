using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// One of a customer's e-mails, with its kind, as the mobile app reads it.
    /// </summary>
    public class ClienteEmail
    {
        public int Cod { get; set; }
        public int CodCliente { get; set; }
        public string Descricao { get; set; }
        public string Email { get; set; }
        public TipoEmail Tipo { get; set; }
    }
}
