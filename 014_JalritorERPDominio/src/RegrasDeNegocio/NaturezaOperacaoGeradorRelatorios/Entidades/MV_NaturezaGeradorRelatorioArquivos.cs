/*
 * Pairs a CodGeradorRelatorio with one CodArquivoGeradorRelatorios;
 * VerificarGeracaoRelatorioPersonalizadoNatureza builds one per resolved file.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios.Entidades
{
	public class MV_NaturezaGeradorRelatorioArquivos
	{
		public int CodGeradorRelatorio { get; set; }
		public int CodArquivoGeradorRelatorios { get; set; }
	}
}
