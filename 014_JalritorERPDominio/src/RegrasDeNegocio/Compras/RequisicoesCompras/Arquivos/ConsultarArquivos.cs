/*
 * Lists the files of a purchase requisition, or the current user's unattached files. The rows are
 * ordered by key and projected into MV_Arquivos for display.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Arquivos.Entidades;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Arquivos
{
	public class ConsultarArquivos
	{
		DataBaseEntities _db;
		public ConsultarArquivos(DataBaseEntities db = null)
		{
			if (db != null)
				this._db = db;
			else
				this._db = new DataBaseEntities();
		}
		public List<MV_Arquivos> CarregarDados(int codRequisicoesCompras)
		{
			var arquivos = _db.TAB_RequisicoesComprasArquivos.OrderBy(rca => rca.Cod)
														   .Select(rca => new MV_Arquivos
														   {
															   Cod = rca.Cod,
															   CodRequisicoesCompras = rca.CodRequisicoesCompras,
															   CodUsuarios = rca.CodUsuarios,
															   Descricao = rca.Descricao,
															   ArquivoBytes = rca.ArquivoBytes
														   });
			var where = LinqKit.PredicateBuilder.True<MV_Arquivos>();
			// A positive code returns that requisition's files. Zero or a negative code returns
			// files with no requisition that belong to the session user.
			if (codRequisicoesCompras > 0)
				where = where.And(x => x.CodRequisicoesCompras == codRequisicoesCompras);
			else
				where = where.And(x => x.CodRequisicoesCompras == null && x.CodUsuarios == _db.SessionUser.Cod);

			// AsExpandable lets the LinqKit-built predicate be used inside the query. The whole
			// query, including the file bytes, runs at ToList.
			return arquivos.AsExpandable().Where(where).ToList();
		}
	}

}
