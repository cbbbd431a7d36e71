/*
 * Carries one client e-mail between callers and GravarEmail, which copies these fields onto a
 * stored row, uses Edit to choose between update and insert, and uses Cod to find the row to
 * update.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email.Entidades
{
    public class MV_Email
    {

        public bool Edit { get; set; }

        public int Cod { get; set; }

        public string Descricao { get; set; }

        public int CodClientes { get; set; }

        public string Cliente { get; set; }


        public string Email { get; set; }
        public bool? UtilizarSolicitacaoAssinaturaEletronicaEmail { get; set; }

        public TipoEmail TipoEmail { get; set; }
        /// <summary>
        /// Computed from TipoEmail on every read and has no setter, so it is never copied onto the
        /// stored row.
        /// </summary>
        public string TipoEmailDescricao { get { return EnumHelper.RetornaDescricaoDoEnumerado(TipoEmail, true); } }
        public TAB_Clientes TAB_Clientes { get; set; }


    }
}
