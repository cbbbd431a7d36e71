/*
 * Login reply carrying a token string and an employee code.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class RetornoLogin
    {
        public string Token { get; set; }
        public int CodFuncionario { get; set; }
    }
}
