/*
 * Holds a database context, taken from the caller or newly created, and defines no query methods.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Pedidos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Pedidos
{
	public class ConsultarPedidos
	{
		DataBaseEntities _db;
		public ConsultarPedidos(DataBaseEntities db = null)
		{
			if (db != null)
				this._db = db;
			else
				this._db = new DataBaseEntities();
		}
	}
}
