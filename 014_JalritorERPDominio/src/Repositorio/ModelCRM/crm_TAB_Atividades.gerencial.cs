// Member of crm_TAB_Atividades that the project stages' activity list (ConsultarProjetosEtapas)
// reads, written from that user: the hours budgeted for the activity (its responsible, which the
// list shows, is in crm_TAB_Atividades.rotinas.cs). The map leaves it to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_Atividades
	{
		public decimal? HorasOrcadas { get; set; }
	}
}
