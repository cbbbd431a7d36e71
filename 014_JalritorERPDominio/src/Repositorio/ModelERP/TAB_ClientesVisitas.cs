/*
 * A visit row tied to a visit type, an optional culture, a customer, a channel customer and a
 * tracking user. The schedule, status and check-in fields are in the other partial part. The
 * constructor starts the images set empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesVisitas
	{
		public TAB_ClientesVisitas()
		{
			this.TAB_ClientesVisitasImagens = new HashSet<TAB_ClientesVisitasImagens>();
		}

		public int Cod { get; set; }
		public int CodClientesVisitasTipos { get; set; }
		public int? CodCulturas { get; set; }
		public int? CodClientes { get; set; }
		/// <summary>
		/// A second key to TAB_Clientes, with the navigation TAB_ClientesCanal, so a visit may
		/// reference two customers at once.
		/// </summary>
		public int? CodClientesCanal { get; set; }
		public int? CodUsuariosRastreamento { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Clientes TAB_ClientesCanal { get; set; }
		public virtual TAB_ClientesVisitasTipos TAB_ClientesVisitasTipos { get; set; }
		public virtual TAB_Culturas TAB_Culturas { get; set; }
		public virtual TAB_UsuariosRastreamento TAB_UsuariosRastreamento { get; set; }
		public virtual ICollection<TAB_ClientesVisitasImagens> TAB_ClientesVisitasImagens { get; set; }
	}
}
