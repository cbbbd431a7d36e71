/*
 * Builds one combined query by appending each new query to those already gathered.
 */
using System.Linq;
using System.Web.Http;
using System.Data.Entity;
using System.Data.Common;
using System.Data.SqlClient;
using EstoqueDisponivelEntidade = Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades.EstoqueDisponivel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
	public partial class EstoqueDisponivel
	{
		/// <summary>
		/// The caller's variable must start as null, and the ref parameter replaces it.
		/// </summary>
		private void AdicionaQuery(ref IQueryable<EstoqueDisponivelEntidade> queryDisp, IQueryable<EstoqueDisponivelEntidade> query)
		{
			// The first call takes the query as it is; later calls use Concat, which keeps
			// duplicate rows.
			if (queryDisp == null)
				queryDisp = query;
			else
				queryDisp = queryDisp.Concat(query);
		}
	}
}
