/*
 * A city with its state, IBGE codes, coordinates held as text, ISSQN rate and optional typology.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Cidades
	{
		/// <summary>
		/// The Key attribute marks Cod as the primary key, since EF would not infer one from that
		/// name.
		/// </summary>
		[System.ComponentModel.DataAnnotations.Key]
		public int Cod { get; set; }
		public int? CodTipologia { get; set; }
		public string Descricao { get; set; }
		public string Estado { get; set; }
		public int? CodCidadeIBGE { get; set; }
		public int? CodEstadoIBGE { get; set; }
		public string Lat { get; set; }
		public string Lng { get; set; }
		public decimal? AliquotaISSQN { get; set; }

		public virtual TAB_ClientesTipologia TAB_ClientesTipologia { get; set; }
	}
}
