/*
 * Deletes requisition files, either one by key or entity, or all files of a requisition or of the
 * user's pending set. Each deletion checks for null and runs Excluir validation before removing
 * the row, and saving is controlled by persisteEntidade.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Arquivos
{
	public class ExcluirArquivos
	{
		DataBaseEntities _db;
		public ExcluirArquivos(DataBaseEntities db = null)
		{
			if (db != null)
				this._db = db;
			else
				this._db = new DataBaseEntities();
		}
		/// <summary>
		/// A key with no row reaches the null check in the overload and throws. This overload saves
		/// immediately unless told otherwise.
		/// </summary>
		public void Excluir(int codRequisicoesComprasArquivos, bool persisteEntidade = true)
		{
			var tabRequisicoesComprasArquivos = _db.TAB_RequisicoesComprasArquivos.Find(codRequisicoesComprasArquivos);
			Excluir(tabRequisicoesComprasArquivos, persisteEntidade);
		}
        public void Excluir(TAB_RequisicoesComprasArquivos tabRequisicoesComprasArquivos, bool persisteEntidade)
        {
            if (tabRequisicoesComprasArquivos == null)
                throw new RegraDeNegocioException("Arquivo da requisição de compra não encontrado para ser excluído.");

            tabRequisicoesComprasArquivos.Validar(Util.TipoDeValidacao.Excluir, _db);

			_db.TAB_RequisicoesComprasArquivos.Remove(tabRequisicoesComprasArquivos);
            if (persisteEntidade)
				_db.SaveChanges();
        }
		/// <summary>
		/// Uses the same filter as ConsultarArquivos: a positive code selects that requisition's
		/// files, otherwise the session user's files with no requisition.
		/// </summary>
		public void ExcluirTodos(int codRequisicoesCompras, bool persisteEntidade)
		{
			var arquivos = _db.TAB_RequisicoesComprasArquivos.Select(rcp => rcp);
			var where = LinqKit.PredicateBuilder.True<TAB_RequisicoesComprasArquivos>();
			if (codRequisicoesCompras > 0)
				where = where.And(x => x.CodRequisicoesCompras == codRequisicoesCompras);
			else
				where = where.And(x => x.CodRequisicoesCompras == null && x.CodUsuarios == _db.SessionUser.Cod);

			var result = arquivos.AsExpandable().Where(where).ToList();
			// Each removal passes false, so nothing is saved inside the loop and one SaveChanges
			// below writes them all. If any file fails validation, the exception stops the loop,
			// and earlier removals stay pending in the context.
			result.ForEach(arquivo => Excluir(arquivo, false));

			if (persisteEntidade)
				_db.SaveChanges();
		}
	}

}
