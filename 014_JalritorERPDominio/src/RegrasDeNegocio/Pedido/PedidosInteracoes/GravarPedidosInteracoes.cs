/*
 * Records one interaction on an order by copying an MV_PedidosInteracoes into a new
 * TAB_PedidosInteracoes entity stamped with the current time.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosInteracoes.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosInteracoes
{
	public sealed class GravarPedidosInteracoes
	{
		private readonly DataBaseEntities _db;

		public GravarPedidosInteracoes(DataBaseEntities db = null)
		{
			// A shared context lets this insert join other pending changes; otherwise a private
			// one is created.
			_db = db ?? new DataBaseEntities();
		}

		public void Gravar(MV_PedidosInteracoes mvPedidosInteracoes, bool persisteEntidade)
		{
			// Data comes from DateTime.Now, not from the input model.
			var pedidosItensFasesObra = new TAB_PedidosInteracoes
			{
				CodPedidos = mvPedidosInteracoes.CodPedidos,
				CodUsuarios = mvPedidosInteracoes.CodUsuarios,
				Data = DateTime.Now,
				Texto = mvPedidosInteracoes.Texto,
				Status = mvPedidosInteracoes.Status
			};
			_db.TAB_PedidosInteracoes.Add(pedidosItensFasesObra);

			// With false the row is only added, and is written when SaveChanges runs on the same
			// context.
			if (persisteEntidade)
				_db.SaveChanges();
		}
	}
}
