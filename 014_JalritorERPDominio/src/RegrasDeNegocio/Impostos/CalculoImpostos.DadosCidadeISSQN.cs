using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Impostos;
using Jalritor.Impostos.Impostos;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;
using Newtonsoft.Json;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos
{
	/// <summary>
	/// Classe responsável por fazer os cálculos de impostos das vendas
	/// </summary>
	public partial class CalculoImpostos
	{
		/// <summary>
		/// Carrega os dados em que a cidade é incidente o imposto
		/// </summary>
		private void CarregarDadosCidadeInscidenciaISSQN(int codCidadesIncidenciaISSQN)
		{
			// Zero means no incidence city was given, so the customer's existing rate is left
			// untouched.
			if (codCidadesIncidenciaISSQN == 0)
				return;

			// Only the rate column is selected, so Entity Framework does not load the whole city
			// row.
			var cidadesIncidencia = db.TAB_Cidades.Where(cid => cid.Cod == codCidadesIncidenciaISSQN).
				Select(cid => new
				{
					cid.AliquotaISSQN
				}).FirstOrDefault();

			if (cidadesIncidencia == null)
				throw new RegraDeNegocioException("Cidade de incidência do ISSQN não foi encontrada para calcular os impostos, tente novamente.");
			
			// A city found with no rate stores zero here instead of raising the not-found error.
			Venda.Cliente.AliquotaISSQNCidade = cidadesIncidencia.AliquotaISSQN.GetValueOrDefault();
		}
	   
	}
}
