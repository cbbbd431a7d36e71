namespace Jalritor.ERP.Dominio.ApiControllers.Entidades
{
    /// <summary>
    /// The sign-in the mobile app sends: the ERP user's login and password.
    /// </summary>
    public class Login
    {
        public string Usuario { get; set; }
        public string Senha { get; set; }
    }
}
