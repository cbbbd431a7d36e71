/*
 * Payment-side file extensions and layouts; Remessa builds only CNAB_240 files.
 */
namespace Jalritor.Boleto.Pagamento.UtilPagamento
{
	public enum Extensao
	{
		CRM,
		REM,
		TXT
	}
	public enum Layout
	{
		CNAB_240
	}
}
