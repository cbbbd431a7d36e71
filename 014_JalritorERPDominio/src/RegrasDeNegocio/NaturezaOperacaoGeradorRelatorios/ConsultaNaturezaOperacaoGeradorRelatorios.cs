/*
 * Builds a deferred query over TAB_NaturezaOperacaoGeradorRelatorios and projects each row to its
 * Cod, CodGeradorRelatorio and CodNaturezaOperacao. It can narrow the rows to one
 * CodNaturezaOperacao. Nothing runs until the caller enumerates the result, and it runs against
 * the context given to the constructor or a new one.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios.Entidades;
using Jalritor.Util.UI;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios
{
	public class ConsultaNaturezaOperacaoGeradorRelatorios
	{
		DataBaseEntities db;
		public ConsultaNaturezaOperacaoGeradorRelatorios(DataBaseEntities db = null)
		{
			if (db != null)
				this.db = db;
			else
				this.db = new DataBaseEntities();
		}

		public IQueryable<MV_ConsultaNaturezaOperacaoGeradorRelatorios> CarregarDados(int codNaturezasOperacoes)
		{
			var result = (from nogr in db.TAB_NaturezaOperacaoGeradorRelatorios
						  select new MV_ConsultaNaturezaOperacaoGeradorRelatorios
						  {
							  Cod = nogr.Cod,
							  CodGeradorRelatorio = nogr.CodGeradorRelatorio,
							  CodNaturezaOperacao = nogr.CodNaturezaOperacao
						  }).AsQueryable();

			// PredicateBuilder.True starts with a filter that is always true. So a
			// codNaturezasOperacoes of 0 or less returns every row, and a positive code adds an
			// equality test.
			var predicate = PredicateBuilder.True<MV_ConsultaNaturezaOperacaoGeradorRelatorios>();

			if (codNaturezasOperacoes > 0)
				predicate = predicate.And(x => x.CodNaturezaOperacao == codNaturezasOperacoes);

			// AsExpandable lets LinqKit expand the combined predicate into an expression the query
			// provider can translate.
			result = result.AsExpandable().Where(predicate);

			return result;
		}
	}
}
