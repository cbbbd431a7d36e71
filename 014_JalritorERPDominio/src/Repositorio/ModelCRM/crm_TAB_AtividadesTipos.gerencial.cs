// Member of crm_TAB_AtividadesTipos that the project stages' activity list (ConsultarProjetosEtapas)
// reads: how the activities of this type count toward a project's hours (none set counts the
// executed hours). The map leaves it to EF's conventions.
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesTipos
	{
		public TipoContabilizacaoHorasProjeto? TipoContabilizacaoHorasProjeto { get; set; }
	}
}
