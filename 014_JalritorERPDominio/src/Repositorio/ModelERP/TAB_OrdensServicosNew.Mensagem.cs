// Members of TAB_OrdensServicosNew that the Auryn integration writes (control number, expected date, the
// customer's vehicle and the object serviced) and the service-order messages read (tags
// [os_NumeroControle], [os_DataPrevisao], [os_Veiculo], [os_Objeto]); the map leaves them to EF's
// conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_OrdensServicosNew
	{
		public string NumeroControle { get; set; }
		public DateTime? DataPrevisao { get; set; }
		public int? CodClientesVeiculos { get; set; }
		public int? CodObjetos { get; set; }
	}
}
