/*
 * Carries the contact data that GravarProvedoresContatos turns into a stored contact. Descricao
 * and Numero start as empty strings rather than null.
 */
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ProvedoresContatos.Entidades
{
    public class MV_ProvedoresContatos
    {
        public MV_ProvedoresContatos()
        {
            Descricao = "";
            Numero = "";
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Numero { get; set; }

        public int? CodClientes { get; set; }
        public int? CodFuncionarios { get; set; }
        public int? CodTelefones { get; set; }
        public int? CodUsuarios { get; set; }

        /// <summary>
        /// When true, saving over an existing contact rewrites its origin, codes and description.
        /// </summary>
        public bool AtualizarOrigem { get; set; }
        public OrigemContato Origem { get; set; }
    }
}
