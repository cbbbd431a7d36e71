/*
 * Maps one band of the client classification report, bounded below and above by nullable decimal
 * limits.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RelatorioClassificacaoClienteConfiguracoes
	{
		public int Cod { get; set; }
		public decimal? IntervaloInferior { get; set; }
		public decimal? IntervaloSuperior { get; set; }
	}
}
