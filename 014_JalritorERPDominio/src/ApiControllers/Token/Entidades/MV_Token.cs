/*
 * Carries the login and plain password used to request a stored API token.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.Token.Entidades
{
    public class MV_Token
    {
        public string login { get; set; }
        public string senha { get; set; }
    }
}
