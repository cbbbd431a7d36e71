// Members of TAB_ConfiguradorGeral that the web host's start-up and the mobile sign-in read,
// written from those users;
// the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        /// <summary>
        /// Whether the web communication manager (printing and TEF through SignalR) is used.
        /// </summary>
        public bool? UtilizarGerenciadorComunicacaoWeb { get; set; }

        /// <summary>
        /// Serial of the installation's licence.
        /// </summary>
        public string Serial { get; set; }
    }
}
