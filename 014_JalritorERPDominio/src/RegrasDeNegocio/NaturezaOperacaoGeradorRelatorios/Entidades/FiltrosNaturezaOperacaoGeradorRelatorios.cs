/*
 * Carries one integer filter value, CodNatureza, as a settable property.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios.Entidades
{
	public class FiltrosNaturezaOperacaoGeradorRelatorios
	{
		public int CodNatureza { get; set; }
	}
}
