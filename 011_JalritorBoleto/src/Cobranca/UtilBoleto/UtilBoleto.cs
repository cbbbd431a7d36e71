/*
 * Billing-side choices: output file extension and CNAB layout, including undetermined.
 */
namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
	public enum Extencion
	{
		CRM,
		REM
	}
	public enum Layout
	{
		CNAB_240,
		CNAB_400,
		Indefinido
	}
}
