/*
 * Deletes one order-item work phase by key: loads it, runs its Remove validation against the same
 * context, then marks it deleted.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidoItensFasesObra
{
	public class ExcluirFasesObra
	{
		private DataBaseEntities _db;

		public ExcluirFasesObra(DataBaseEntities db = null)
		{
			if (db != null)
				_db = db;
			else
				_db = new DataBaseEntities();
		}

		public void Excluir(int cod, bool persisteEntidade)
		{
			var fasesObra = _db.TAB_PedidosItensFasesObra.Find(cod);
			// Find gives null for an unknown key, which becomes a business-rule error here.
			if (fasesObra == null)
				throw new RegraDeNegocioException("Não foi possível remover, fase da obra não encontrada.");

			fasesObra.Validar(TipoDeValidacao.Remove, _db);
			_db.TAB_PedidosItensFasesObra.Remove(fasesObra);

			// With false, the delete stays pending until the context is saved.
			if (persisteEntidade)
				_db.SaveChanges();
		}
	}
}
