/*
 * Runs the filtered, paged listing of measurement units for a grid. CarregarDados projects
 * database rows into Entidades.UnidadesMedidas and joins the optional description and type filters
 * into one LinqKit predicate. It orders by Cod, hands the query to Paginacao for the page and the
 * total count, then may re-sort the fetched list in memory by the column the grid asked for.
 */
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.UnidadesMedidas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using ModelUnidadesMedidas = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_UnidadesMedidas;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.UnidadesMedidas
{
	public class ConsultarUnidadesMedidas
	{
		private DataBaseEntities _db;

		/// <summary>
		/// Uses the caller's context when one is given, so queries share its tracking; otherwise it
		/// opens its own.
		/// </summary>
		public ConsultarUnidadesMedidas(DataBaseEntities db = null)
		{
			if (db != null) _db = db;
			else _db = new DataBaseEntities();
		}

		public List<Entidades.UnidadesMedidas> CarregarDados(string filtroDescricao, int filtroTipoUnidade,
			int page, int pageSize, out int totalRecords,
			string ordem = "", SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
		{

			IQueryable<Entidades.UnidadesMedidas> query = _db.agrotoxico_TAB_UnidadesMedidas.Select(unid => new Entidades.UnidadesMedidas
			{
				Cod = unid.Cod,
				Descricao = unid.Descricao,
				TipoUnidade = unid.TipoUnidade
			});

			// PredicateBuilder.True starts from an always-true condition so each And below narrows
			// it; with no filters every row passes.
			System.Linq.Expressions.Expression<System.Func<Entidades.UnidadesMedidas, bool>> fsWhere = PredicateBuilder.True<Entidades.UnidadesMedidas>();
			if (!string.IsNullOrWhiteSpace(filtroDescricao))
            {
				// Spaces are stripped from both the term and the stored description before matching, so "kg / ha" matches "kg/ha".
				filtroDescricao = filtroDescricao.Replace(" ", "");
				fsWhere = fsWhere.And(x => (x.Descricao.Replace(" ", "").Contains(filtroDescricao)));
            }

            // A type of 0 or less means no type filter; a positive value is converted to the enum
            // before comparing.
            if (filtroTipoUnidade > 0)
            {
				Enumerados.TipoUnidadesMedidas tipoUnidade = EnumHelper.RetornaEnum<Enumerados.TipoUnidadesMedidas>(filtroTipoUnidade);
				fsWhere = fsWhere.And(x => x.TipoUnidade == tipoUnidade);
			}

			// AsExpandable lets LinqKit expand the combined predicate into an expression the
			// provider can translate.
			query = query.AsExpandable().Where(fsWhere);

			// Ordering by Cod before paging gives pages a fixed sequence.
			query = query.OrderBy(x => x.Cod);

			if (!string.IsNullOrEmpty(ordem))
				pageSize = 0;

			Paginacao<Entidades.UnidadesMedidas>.Dados result = new Paginacao<Entidades.UnidadesMedidas>().MontaQuery(query, page, pageSize);

			List<Entidades.UnidadesMedidas> lstModelo = result.Query.ToList();
			totalRecords = result.QuantidadeRegistros;

			//ORDENAÇÃO DO PAGINATE DA GRID
			switch (ordem)
			{
				// Sorting runs after ToList because TipoUnidadeDescricao is computed in C# through
				// EnumHelper; any other ordem value keeps the Cod order.
				case "TipoUnidade":
					if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
						lstModelo = lstModelo.OrderBy(x => x.TipoUnidadeDescricao).ToList();
					else
						lstModelo = lstModelo.OrderByDescending(x => x.TipoUnidadeDescricao).ToList();
					break;
				case "Descricao":
					if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
						lstModelo = lstModelo.OrderBy(x => x.Descricao).ToList();
					else
						lstModelo = lstModelo.OrderByDescending(x => x.Descricao).ToList();
					break;
			}

			return lstModelo;
		}
	}
}
