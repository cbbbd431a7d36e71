/*
 * Read model for listing cancellation routines that holds company codes and names and exposes the
 * document type and the company list as display text.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.CancelamentoDocumentos.Entidades
{
    public class MV_ConsultaRotinasAutomaticasCancelamentoDocumentos
    {
        /// <summary>
        /// Both lists start empty so the description properties and callers need no null check on a
        /// fresh instance.
        /// </summary>
        public MV_ConsultaRotinasAutomaticasCancelamentoDocumentos()
        {
            this.CodEmpresas = new List<int>();
            this.Empresas = new List<string>();
        }

        public int Cod { get; set; }

        public List<int> CodEmpresas { get; set; }

        public TipoDocumento TipoDocumento { get; set; }

        public string TipoDocumentoDescricao
        {
            get { return Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(TipoDocumento, true); }
        }

        public List<string> Empresas { get; set; }

        public string EmpresasDescricao
        {
            get
            {
                // Joins names with comma and space, for example ["A", "B"] gives "A, B"; an empty
                // list gives an empty string.
                return string.Join(", ", this.Empresas);
            }
        }
    }
}
