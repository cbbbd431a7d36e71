/*
 * Accounting entry: value, complementary history, entry type and closing month/year text. It has a
 * required company and a navigation to its chart of accounts record. ContaNumero is a non-nullable
 * int.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Contabilidade
	{
		public int Cod { get; set; }
		public decimal? Valor { get; set; }
		public string HistoricoComplementar { get; set; }
		public string TipoLancamento { get; set; }
		public string FechamentoMesAno { get; set; }
		public int CodEmpresas { get; set; }
		public int ContaNumero { get; set; }

		public virtual TAB_ContabilidadePlanoContas TAB_ContabilidadePlanoContas { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
	}
}
