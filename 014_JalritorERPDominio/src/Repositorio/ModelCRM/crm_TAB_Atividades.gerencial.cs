// Members of crm_TAB_Atividades that the project stages' activity list (ConsultarProjetosEtapas)
// and the Azure DevOps activity webhook read: the contact responsible for the activity (project
// members and news name their people as contacts too) and the hours budgeted for it. The map leaves
// them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_Atividades
	{
		public int? CodUsuariosResponsavel { get; set; }
		public decimal? HorasOrcadas { get; set; }
	}
}
