/*
 * Entity of a tax classification: CST and classification codes with their descriptions, a required
 * reduction percentage, and an optional validity window from DataInicioVigencia to
 * DataFimVigencia.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelTributacao
{
	public partial class tributacao_TAB_ClassificacaoTributaria
	{
		public int Cod { get; set; }
		public string CST { get; set; }
		public string CSTDescricao { get; set; }
		public string ClassificacaoTributaria { get; set; }
		public string ClassificacaoTributariaDescricao { get; set; }
		public decimal PercentualReducao { get; set; }
		public DateTime? DataInicioVigencia { get; set; }
		public DateTime? DataFimVigencia { get; set; }
	}
}
