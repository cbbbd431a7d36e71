// Members of TAB_Telefones that the SMS sending to a client's phones reads (whether the phone takes SMS and for which
// purpose: general, sales or invoices); the map leaves them to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Telefones
	{
		public bool? EnviarSMS { get; set; }
		public TipoEmail? FinalidadeEnvioMensagem { get; set; }
	}
}
