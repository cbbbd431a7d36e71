/*
 * Entity of a trip: its key, optional keys to a customer vehicle, a fleet vehicle and a route
 * (CodRota, whose route lists its trips in frota_TAB_Viagens), and the refuellings, entries and
 * deliveries recorded against it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
	public partial class frota_TAB_Viagens
	{
		/// <summary>
		/// Each child collection starts empty, so refuellings, entries and deliveries can be added
		/// to a new trip at once.
		/// </summary>
		public frota_TAB_Viagens()
		{
			this.frota_TAB_VeiculosAbastecimentos = new HashSet<frota_TAB_VeiculosAbastecimentos>();
			this.frota_TAB_VeiculosLancamentos = new HashSet<frota_TAB_VeiculosLancamentos>();
			this.frota_TAB_ViagensEntregas = new HashSet<frota_TAB_ViagensEntregas>();
		}

		public int Cod { get; set; }
		public int? CodClientesVeiculos { get; set; }
		public int? CodVeiculos { get; set; }
		public int? CodRota { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_ClientesVeiculos TAB_ClientesVeiculos { get; set; }
		public virtual frota_TAB_Rotas frota_TAB_Rotas { get; set; }
		public virtual frota_TAB_Veiculos frota_TAB_Veiculos { get; set; }
		public virtual ICollection<frota_TAB_VeiculosAbastecimentos> frota_TAB_VeiculosAbastecimentos { get; set; }
		public virtual ICollection<frota_TAB_VeiculosLancamentos> frota_TAB_VeiculosLancamentos { get; set; }
		public virtual ICollection<frota_TAB_ViagensEntregas> frota_TAB_ViagensEntregas { get; set; }
	}
}
