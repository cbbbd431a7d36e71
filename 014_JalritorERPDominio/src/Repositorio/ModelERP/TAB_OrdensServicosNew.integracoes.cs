// Columns of TAB_OrdensServicosNew that the Auryn integration fills when it opens a service order
// (type, odometer/rotor hours, second employee, map address, problem and resolution texts, fiscal
// message, end time, status date, payment form, instalment days and the platform's order id); the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_OrdensServicosNew
	{
		public int? CodOrdensServicosNewTipos { get; set; }
		public decimal? KmHs { get; set; }
		public decimal? HorasRotor { get; set; }
		public int? CodFuncionariosAuxiliar { get; set; }
		public string EnderecoMapa { get; set; }
		public string LatitudeLongitude { get; set; }
		public string Problema { get; set; }
		public string ResolucaoProblema { get; set; }
		public string ObservacoesAdicionais { get; set; }
		public string MensagemNF { get; set; }
		public string HoraFinal { get; set; }
		public DateTime? DataUltimaAlteracaoStatus { get; set; }
		public int? FormasPagamento { get; set; }
		public string IntervaloDias { get; set; }
		public int? CodigoIntegracaoAuryn { get; set; }
	}
}
