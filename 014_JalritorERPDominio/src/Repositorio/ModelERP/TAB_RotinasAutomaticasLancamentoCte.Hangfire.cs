// Members of TAB_RotinasAutomaticasLancamentoCte that the scheduling of the automatic routines
// (Hangfire Jobs) reads, written from those users; the map leaves them to EF's conventions (a
// column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_RotinasAutomaticasLancamentoCte
    {
        /// <summary>
        /// When the routine runs, as a cron expression.
        /// </summary>
        public string ExpressaoCrontab { get; set; }
    }
}
