// Members of TAB_RotinasAutomaticasGiver that the scheduling of the automatic routines (Hangfire
// Jobs) reads, written from those users; the map leaves them to EF's conventions (a column of
// the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_RotinasAutomaticasGiver
    {
        /// <summary>
        /// The times of day the routine runs, "HH:MM" entries separated by '|'.
        /// </summary>
        public string HorarioEnvio { get; set; }
    }
}
