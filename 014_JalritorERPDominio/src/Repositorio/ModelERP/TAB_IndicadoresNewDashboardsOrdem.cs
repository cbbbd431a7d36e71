/*
 * Per-user ordering entry for a dashboard indicator, with a position and a favorite flag.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_IndicadoresNewDashboardsOrdem
    {
        public int Cod { get; set; }
        /// <summary>
        /// Nullable, so the indicator link is optional while the user key is always required.
        /// </summary>
        public int? CodIndicadoresNewDashboards { get; set; }
        public int CodUsuarios { get; set; }
        public int Ordem { get; set; }
        public bool Favorito { get; set; }

        public virtual TAB_IndicadoresNewDashboards TAB_IndicadoresNewDashboards { get; set; }
    }
}
