/*
 * Holds one Fusion routine between the screen and the domain: the fields that
 * GravarRotinasAutomaticasFusion copies into the table entity, plus display labels.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Fusion.Entidades
{
    public class MV_RotinasAutomaticasFusion
    {
        public int Cod { get; set; }
        public string Login { get; set; }
        public string Senha { get; set; }
        public string ExpressaoCrontab { get; set; }
        public int CodEmpresas { get; set; }
        public int CodExpedicaoStatus { get; set; }

        /// <summary>
        /// Only ConsultarRotinasAutomaticasFusion fills these labels; Gravar ignores them.
        /// </summary>
        public string Empresas { get; set; }
        public string ExpedicaoStatus { get; set; }

        public RotinasAutomaticasFusionTipoAmbiente TipoAmbiente { get; set; }
    }
}
