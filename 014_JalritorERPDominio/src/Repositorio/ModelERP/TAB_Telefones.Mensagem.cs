// Members of TAB_Telefones that the SMS sending to a client's phones reads (the number, the table the phone belongs to
// and whether it takes SMS), written from that user; the map leaves them to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Telefones
	{
		public bool? EnviarSMS { get; set; }
	}
}
