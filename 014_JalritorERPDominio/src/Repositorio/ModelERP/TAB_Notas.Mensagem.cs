// Member of TAB_Notas that the invoice messages read (the carrier's vehicle plate, tag [nt_Placa]), written
// from that user as TAB_Pedidos holds it for orders; the map leaves it to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Notas
	{
		public string PlacaTransportador { get; set; }
	}
}
