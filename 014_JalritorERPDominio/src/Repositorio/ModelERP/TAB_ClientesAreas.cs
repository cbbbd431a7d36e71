/*
 * One area record of a customer, holding size, productivity and percentage figures. It is tied to
 * a customer and to a culture through CodCulturas, and optionally to one of the customer's
 * registrations.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesAreas
	{
		public int Cod { get; set; }
		public decimal? Area { get; set; }
		public decimal? Produtividade { get; set; }
		public decimal? PercentualPotencial { get; set; }
		public decimal? PercentualExplorarRecebimentoGraos { get; set; }
		public decimal? AreaGlobalIE { get; set; }
		public decimal? AreaIrrigada { get; set; }
		public decimal? QuantidadeSCArrendamento { get; set; }
		public int CodCulturas { get; set; }
		public int CodClientes { get; set; }
		/// <summary>
		/// Nullable, unlike CodClientes and CodCulturas, so an area can exist without a
		/// registration. TAB_ClientesInscricoes holds the matching TAB_ClientesAreas set.
		/// </summary>
		public int? CodClientesInscricoes { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_ClientesInscricoes TAB_ClientesInscricoes { get; set; }
		public virtual TAB_Culturas TAB_Culturas { get; set; }
	}
}
