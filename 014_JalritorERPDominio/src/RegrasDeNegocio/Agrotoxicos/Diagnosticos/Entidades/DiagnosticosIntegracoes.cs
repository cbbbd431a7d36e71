/*
 * Data carrier for one integration of a diagnostic, used both for listing and for saving.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos.Entidades
{
    public class DiagnosticosIntegracoes
    {
        /// <summary>
        /// When set, GravarDiagnosticosIntegracoes links to this parent object instead of
        /// CodDiagnosticos, so a new diagnostic and its integrations can be saved together.
        /// </summary>
        internal agrotoxico_TAB_Diagnosticos agrotoxico_TAB_Diagnosticos { get; set; }

        public int Cod { get; set; }
        public int CodDiagnosticos { get; set; }
        public Enumerados.TipoIntegracao TipoIntegracao { get; set; }
        /// <summary>
        /// Computed from TipoIntegracao on every read and never stored.
        /// </summary>
        public string TipoIntegracaoDescricao { get => Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(TipoIntegracao, true); }
        public string CodigoIntegracao { get; set; }
        public string Descricao { get; set; }
    } //end class
        
}
