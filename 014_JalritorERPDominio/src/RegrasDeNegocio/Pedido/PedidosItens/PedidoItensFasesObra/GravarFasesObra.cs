/*
 * Inserts or updates order-item work phases from MV_FasesObra models. The single-item Gravar picks
 * insert or update from Cod, copies codes and quantity, validates with the matching
 * TipoDeValidacao and registers the entity; the list overload calls it for each item without
 * saving, then saves once. RegraDeNegocioException is rethrown as a new one with the same message.
 */
using System.Collections.Generic;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidoItensFasesObra.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidoItensFasesObra
{
	public class GravarFasesObra
	{
		private DataBaseEntities _db;

		public GravarFasesObra(DataBaseEntities db = null)
		{
			if (db == null)
				_db = new DataBaseEntities();
			else
				_db = db;
		}

		public void Gravar(List<MV_FasesObra> fasesObras, bool persisteEntidade)
		{
			try
			{
				// If an item throws, earlier items stay added or modified in the context, unsaved.
				foreach (var mvFasesObra in fasesObras)
					Gravar(mvFasesObra, persisteEntidade: false);

				if (persisteEntidade)
					_db.SaveChanges();
			}
			catch (RegraDeNegocioException exception)
			{
				throw new RegraDeNegocioException(exception.Message, exception);
			}
		}

		public TAB_PedidosItensFasesObra Gravar(MV_FasesObra mvFasesObra, bool persisteEntidade)
		{
			try
			{
				TAB_PedidosItensFasesObra fasesObra;
				var tipoDeValidacao = TipoDeValidacao.Insert;
				// Example: Cod = 7 loads row 7 and validates as Update; Cod = 0 or below builds a
				// new entity validated as Insert.
				if (mvFasesObra.Cod > 0)
				{
					fasesObra = _db.TAB_PedidosItensFasesObra.Find(mvFasesObra.Cod);
					if (fasesObra == null)
						throw new RegraDeNegocioException("Fase da Obra não encontrada para ser editada.");

					tipoDeValidacao = TipoDeValidacao.Update;
				}
				else
					fasesObra = new TAB_PedidosItensFasesObra();

				fasesObra.CodPedidosItens = mvFasesObra.CodPedidosItens;
				fasesObra.CodProdutos = mvFasesObra.CodProdutos;
				fasesObra.CodPavimento = mvFasesObra.CodPavimento;
				fasesObra.CodFase = mvFasesObra.CodFase;
				fasesObra.CodSubFase = mvFasesObra.CodSubFase;
				fasesObra.Quantidade = mvFasesObra.Quantidade;

				fasesObra.Validar(tipoDeValidacao, _db);
				// Modified marks every property changed, so all columns are written on save.
				if (mvFasesObra.Cod > 0)
					_db.Entry(fasesObra).State = EntityState.Modified;
				else
					_db.TAB_PedidosItensFasesObra.Add(fasesObra);

				if (persisteEntidade)
					_db.SaveChanges();

				return fasesObra;
			}
			catch (RegraDeNegocioException exception)
			{
				throw new RegraDeNegocioException(exception.Message, exception);
			}
		}
	}
}
