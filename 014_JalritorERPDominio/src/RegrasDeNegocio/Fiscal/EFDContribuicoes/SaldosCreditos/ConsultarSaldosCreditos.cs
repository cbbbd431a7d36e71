/*
 * Builds database queries over stored PIS/COFINS credit balance rows, either one row per record or
 * grouped by head company, period and credit code with PIS and COFINS totals in separate columns.
 * Both public methods project into MV_SaldosCreditos, AND together a LinqKit predicate from
 * whichever filter fields are set, and pass the query to a shared ordering routine. The result is
 * an unexecuted IQueryable, so the database is hit only when the caller enumerates it.
 */
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI.WebControls;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos
{
	public class ConsultarSaldosCreditos
	{
		/// <summary>
		/// Shared by both query methods; it must stay alive until the returned queries are
		/// enumerated.
		/// </summary>
		private DataBaseEntities _db;

		public ConsultarSaldosCreditos(DataBaseEntities db = null)
		{
			// A supplied context is used as is, otherwise this instance creates its own.
			if (db != null ) _db = db; else _db = new DataBaseEntities();
		}

		public IQueryable<MV_SaldosCreditos> CarregarDados(Filtros filtros)
		{
			// The balance is computed inside the projection so filtering and sorting on it run in
			// the database, e.g. credit 100 and used 30 give ValorSaldoCredito 70.
			var q = _db.TAB_EFDContribuicoesSaldosCreditos.Select(sc => new MV_SaldosCreditos(){
                Cod = sc.Cod,
                CodEmpresasMatriz = (int?)sc.CodEmpresasMatriz ?? 0,
                AnoMes = sc.AnoMes,
                Tipo = sc.Tipo,
                CodigoCredito = sc.CodigoCredito,
                ValorCredito = sc.ValorCredito,
                ValorCreditoUsado = sc.ValorCreditoUsado,
                ValorSaldoCredito = sc.ValorCredito - sc.ValorCreditoUsado,
                GeradoPelaApuracao = sc.GeradoPelaApuracao
			});

			// Starting from an always-true predicate lets each optional condition be ANDed on;
			// with no filter set, every row passes.
			Expression<System.Func<MV_SaldosCreditos, bool>> filtro = PredicateBuilder.True<MV_SaldosCreditos>();

			if (filtros.CodEmpresasMatriz > 0)
				filtro = filtro.And(x => x.CodEmpresasMatriz == filtros.CodEmpresasMatriz);
			if (filtros.AnoMes > 0)
				filtro = filtro.And(x => x.AnoMes == filtros.AnoMes);
			if (filtros.CodigoCredito > 0)
				filtro = filtro.And(x => x.CodigoCredito == filtros.CodigoCredito);
			// Comparing the numeric value means a null or zero Tipo skips this filter.
			if ((byte?)filtros.Tipo > 0)
				filtro = filtro.And(x => x.Tipo == filtros.Tipo);
			// Comparing with true treats a null flag as off; only balances strictly above zero
			// remain.
			if (filtros.SomenteComSaldo == true)
				filtro = filtro.And(x => x.ValorSaldoCredito > (decimal?)0);
			// The separate switch lets callers search for GeradoPelaApuracao equal to false, which
			// a plain value check could not tell apart from no filter.
			if (filtros.FiltrarGeradoPelaApuracao == true)
				filtro = filtro.And(x => x.GeradoPelaApuracao == filtros.GeradoPelaApuracao);

			// AsExpandable makes LinqKit expand the combined predicate before the query provider
			// translates it.
			q = q.AsExpandable().Where(filtro);

			string ordem = "";
			// Used when the caller gives no direction.
			SortDirection direcaoOrdem = SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem))
                ordem = filtros.Ordem;
            if (filtros.DirecaoOrdem.HasValue)
                direcaoOrdem = filtros.DirecaoOrdem.Value;

            Ordenacao(ref ordem, ref direcaoOrdem, ref q);

            return q;
		}

		public IQueryable<MV_SaldosCreditos> CarregarDadosAgrupado(Filtros filtros)
		{
			// Each group splits its rows by Tipo, e.g. PIS credit 100 used 40 and COFINS credit
			// 300 used 100 give ValorSaldoPIS 60 and ValorSaldoCOFINS 200; Cod and Tipo are not
			// set on grouped rows.
			var q = _db.TAB_EFDContribuicoesSaldosCreditos
				.GroupBy(sc => new { CodEmpresasMatriz = sc.CodEmpresasMatriz, AnoMes = sc.AnoMes, CodigoCredito = sc.CodigoCredito }, sc => new
				{
					sc = sc
				})
				.Select(g => new MV_SaldosCreditos()
				{
					CodEmpresasMatriz = (int?)g.Key.CodEmpresasMatriz ?? 0,
					AnoMes = g.Key.AnoMes,
					CodigoCredito = g.Key.CodigoCredito,

					ValorCreditoPIS = g.Where(x => x.sc.Tipo == TipoPISCOFINS.PIS).Sum(x => x.sc.ValorCredito),
					ValorCreditoUsadoPIS = g.Where(x => x.sc.Tipo == TipoPISCOFINS.PIS).Sum(x => x.sc.ValorCreditoUsado),

					ValorCreditoCOFINS = g.Where(x => x.sc.Tipo == TipoPISCOFINS.COFINS).Sum(x => x.sc.ValorCredito),
					ValorCreditoUsadoCOFINS = g.Where(x => x.sc.Tipo == TipoPISCOFINS.COFINS).Sum(x => x.sc.ValorCreditoUsado),

					ValorSaldoPIS = g.Where(x => x.sc.Tipo == TipoPISCOFINS.PIS).Sum(x => x.sc.ValorCredito) - g.Where(x => x.sc.Tipo == TipoPISCOFINS.PIS).Sum(x => x.sc.ValorCreditoUsado),
					ValorSaldoCOFINS = g.Where(x => x.sc.Tipo == TipoPISCOFINS.COFINS).Sum(x => x.sc.ValorCredito) - g.Where(x => x.sc.Tipo == TipoPISCOFINS.COFINS).Sum(x => x.sc.ValorCreditoUsado),
				});

			Expression<System.Func<MV_SaldosCreditos, bool>> filtro = PredicateBuilder.True<MV_SaldosCreditos>();

			if (filtros.CodEmpresasMatriz > 0)
				filtro = filtro.And(x => x.CodEmpresasMatriz == filtros.CodEmpresasMatriz);
			if (filtros.AnoMes > 0)
				filtro = filtro.And(x => x.AnoMes == filtros.AnoMes);
			if (filtros.CodigoCredito > 0)
				filtro = filtro.And(x => x.CodigoCredito == filtros.CodigoCredito);
			// A group is kept when either its PIS or its COFINS balance is positive; there is no
			// Tipo filter here because both types are already columns.
			if (filtros.SomenteComSaldo == true)
				filtro = filtro.And(x => x.ValorSaldoPIS > (decimal?)0 || x.ValorSaldoCOFINS > (decimal?)0);

			q = q.AsExpandable().Where(filtro);

			string ordem = "";
			SortDirection direcaoOrdem = SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem))
                ordem = filtros.Ordem;
            if (filtros.DirecaoOrdem.HasValue)
                direcaoOrdem = filtros.DirecaoOrdem.Value;

            Ordenacao(ref ordem, ref direcaoOrdem, ref q);

            return q;
		}

		/// <summary>
		/// Only query is reassigned; unknown or empty keys fall to the default order.
		/// </summary>
		private void Ordenacao(ref string ordem, ref SortDirection direcaoOrdem, ref IQueryable<MV_SaldosCreditos> query)
		{
			switch (ordem)
			{
				case "CodEmpresasMatriz":
					// Rows of one company are further ordered newest period first.
					if (direcaoOrdem == SortDirection.Ascending) query = query.OrderBy(x => x.CodEmpresasMatriz).ThenByDescending(x => x.AnoMes); else query = query.OrderByDescending(x => x.CodEmpresasMatriz).ThenByDescending(x => x.AnoMes);
					break;
				case "Cod":
					if (direcaoOrdem == SortDirection.Ascending) query = query.OrderBy(x => x.Cod); else query = query.OrderByDescending(x => x.Cod);
					break;
				// The key "Periodo" sorts on AnoMes.
				case "Periodo":
					if (direcaoOrdem == SortDirection.Ascending) query = query.OrderBy(x => x.AnoMes); else query = query.OrderByDescending(x => x.AnoMes);
					break;
				case "CodigoCredito":
					if (direcaoOrdem == SortDirection.Ascending) query = query.OrderBy(x => x.CodigoCredito); else query = query.OrderByDescending(x => x.CodigoCredito);
					break;
				case "ValorCreditoPIS":
					if (direcaoOrdem == SortDirection.Ascending) query = query.OrderBy(x => x.ValorCreditoPIS); else query = query.OrderByDescending(x => x.ValorCreditoPIS);
					break;
				case "ValorCreditoUsadoPIS":
					if (direcaoOrdem == SortDirection.Ascending) query = query.OrderBy(x => x.ValorCreditoUsadoPIS); else query = query.OrderByDescending(x => x.ValorCreditoUsadoPIS);
					break;
				case "ValorCreditoCOFINS":
					if (direcaoOrdem == SortDirection.Ascending) query = query.OrderBy(x => x.ValorCreditoCOFINS); else query = query.OrderByDescending(x => x.ValorCreditoCOFINS);
					break;
				case "ValorCreditoUsadoCOFINS":
					if (direcaoOrdem == SortDirection.Ascending) query = query.OrderBy(x => x.ValorCreditoUsadoCOFINS); else query = query.OrderByDescending(x => x.ValorCreditoUsadoCOFINS);
					break;
				default:
                    // The default ignores the requested direction: newest period first, then
                    // company ascending.
                    query = query.OrderByDescending(x => x.AnoMes).ThenBy(x => x.CodEmpresasMatriz);
					break;
			}
		}

	}
}
