/*
 * Currency view model; Edit tells the save routine whether to update or insert.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Moedas.Entidades
{
	public class MV_Moedas
	{
		public bool Edit { get; set; }

		public int Cod { get; set; }

		public string Descricao { get; set; }

		public decimal? BonificacaoMaxima { get; set; }

		public MV_Moedas() { }
    }
}
