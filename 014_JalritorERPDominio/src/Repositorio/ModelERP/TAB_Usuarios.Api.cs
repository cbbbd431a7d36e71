// Members of TAB_Usuarios that the Web API reads (the token issue, the mobile sign-in, the Azure DevOps webhooks), written
// from those users; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Usuarios
    {
        public string Login { get; set; }
        public bool PermiteAcessoMobile { get; set; }
        /// <summary>
        /// The user's name in Azure DevOps (without its domain), by which work items are matched.
        /// </summary>
        public string UsuarioAzureDevops { get; set; }
    }
}
