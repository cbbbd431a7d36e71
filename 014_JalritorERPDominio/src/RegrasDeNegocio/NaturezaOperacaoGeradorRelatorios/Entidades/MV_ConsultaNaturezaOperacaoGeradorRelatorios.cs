/*
 * Row shape produced by ConsultaNaturezaOperacaoGeradorRelatorios.CarregarDados: the link's Cod
 * plus its two foreign codes.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios.Entidades
{
	public class MV_ConsultaNaturezaOperacaoGeradorRelatorios
	{
		public int Cod { get; set; }
		public int CodNaturezaOperacao { get; set; }
		public int CodGeradorRelatorio { get; set; }
	}
}
