/*
 * A settable description held in a class with an empty constructor.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Moedas.Entidades
{
	public class FiltrosMoedas
	{
		public string Descricao { get; set; }

		public FiltrosMoedas() { }
    }
}
