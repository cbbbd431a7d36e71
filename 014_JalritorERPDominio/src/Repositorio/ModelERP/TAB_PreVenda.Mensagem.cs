// Members of TAB_PreVenda that the pre-sale messages read (its operation, whose "sends message" flag
// decides the send, its origin number and final consumer's name, tags [pv_NumeroOrigem] and
// [pv_cli_ConsumidorFinal]); the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PreVenda
	{
		public int? CodNaturezaOperacao { get; set; }
		public string NumeroOrigem { get; set; }
		public string DescricaoConsumidorFinal { get; set; }
	}
}
