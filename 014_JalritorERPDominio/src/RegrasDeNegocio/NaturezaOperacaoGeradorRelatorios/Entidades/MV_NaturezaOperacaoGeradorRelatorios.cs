/*
 * Input for GravarNaturezaOperacaoGeradorRelatorios.Gravar, which reads CodNaturezaOperacao and
 * CodGeradorRelatorios, and for report generation, which fills NaturezaGeradorRelatorioArquivos.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NaturezaOperacaoGeradorRelatorios.Entidades
{
	public class MV_NaturezaOperacaoGeradorRelatorios
	{
		public int Cod { get; set; }
		public int CodNaturezaOperacao { get; set; }
		public List<int> CodGeradorRelatorios { get; set; }
		public List<MV_NaturezaGeradorRelatorioArquivos> NaturezaGeradorRelatorioArquivos { get; set; }
	}
}
