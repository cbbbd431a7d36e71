/*
 * Loads one order-item work phase by key, throwing a business-rule error instead of returning null
 * when none matches.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidoItensFasesObra
{
	public class PesquisarFasesObra
	{
		private DataBaseEntities _db;

		public PesquisarFasesObra(DataBaseEntities db = null)
		{
			if (db != null)
				_db = db;
			else
				_db = new DataBaseEntities();
		}

		public TAB_PedidosItensFasesObra Pesquisar(int cod)
		{
			// Find first looks at entities already tracked by the context.
			var fasesObra = _db.TAB_PedidosItensFasesObra.Find(cod);
			if (fasesObra == null)
				throw new RegraDeNegocioException("Pesquisa da Fase de Obra não encontrada, realize a pesquisa novamente.");

			return fasesObra;
		}
	}
}
