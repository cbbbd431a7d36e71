/*
 * Entity row of grain-specific flags for an operation nature, stored as integers and optionally
 * tied to one TAB_NaturezaOperacao row.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_NaturezaOperacaoGraos
	{
		public int Cod { get; set; }
		public int DevolucaoDeposito { get; set; }
		public int CompraFixarDevolucao { get; set; }
		public int? CodNaturezaOperacao { get; set; }

		public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
	}
}
