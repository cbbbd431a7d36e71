/*
 * Status of a service order. Sibling parts add its description and its stock and promotion flags.
 * This part holds the key and the four sets of rows that refer to a status, each started empty by
 * the constructor.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_OrdensServicosNewStatus
	{
		public TAB_OrdensServicosNewStatus()
		{
			this.TAB_AurynConfiguracoes = new HashSet<TAB_AurynConfiguracoes>();
			this.TAB_OrdensServicosNewInteracoes = new HashSet<TAB_OrdensServicosNewInteracoes>();
			this.TAB_OrdensServicosNewProdutos = new HashSet<TAB_OrdensServicosNewProdutos>();
			this.TAB_UsuariosOrdensServicosNewStatus = new HashSet<TAB_UsuariosOrdensServicosNewStatus>();
		}

		/// <summary>
		/// Key that service orders store in CodOrdensServicosNewStatus.
		/// </summary>
		public int Cod { get; set; }

		public virtual ICollection<TAB_AurynConfiguracoes> TAB_AurynConfiguracoes { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewInteracoes> TAB_OrdensServicosNewInteracoes { get; set; }
		public virtual ICollection<TAB_OrdensServicosNewProdutos> TAB_OrdensServicosNewProdutos { get; set; }
		public virtual ICollection<TAB_UsuariosOrdensServicosNewStatus> TAB_UsuariosOrdensServicosNewStatus { get; set; }
	}
}
