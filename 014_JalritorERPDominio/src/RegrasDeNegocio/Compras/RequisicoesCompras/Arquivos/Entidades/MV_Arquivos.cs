/*
 * View model for a requisition file. It adds a display name without the extension and an icon
 * derived from the file name.
 */
using Jalritor.Util.UI;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Arquivos.Entidades
{
	public class MV_Arquivos
	{
		public int Cod { get; set; }
		public int? CodRequisicoesCompras { get; set; }
		public int? CodUsuarios { get; set; }
		public string Descricao { get; set; }
		public byte[] ArquivoBytes { get; set; }

		public string DescricaoGrid { get { return RetornaDescricaoArquivoSemExtensao(); } private set { } }
		public string Icone { get { return ArquivosHelper.RetornaIconeArquivo(Descricao, "font-22"); } private set { } }

		/// <summary>
		/// Drops the last dot-separated part and joins the rest without dots. For example,
		/// "nota.fiscal.pdf" gives "notafiscal", "relatorio.pdf" gives "relatorio", and a name with
		/// no dot gives an empty string.
		/// </summary>
		private string RetornaDescricaoArquivoSemExtensao()
		{
			string retorno = string.Empty;
			string[] split = this.Descricao.Split('.');
			for (int i = 0; i < split.Length - 1; i++)
			{
				retorno += split[i];
			}
			return retorno;
		}
		public MV_Arquivos()
		{
		}
	}
}
