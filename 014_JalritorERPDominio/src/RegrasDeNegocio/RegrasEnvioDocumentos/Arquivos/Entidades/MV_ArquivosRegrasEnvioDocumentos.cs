/*
 * Carries one rule file's fields. Gravar reads DescricaoArquivo, ArquivoBytes and either the
 * linked entity or CodRegrasEnvioDocumentos.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Arquivos.Entidades
{
	public class MV_ArquivosRegrasEnvioDocumentos
	{
		public int Cod { get; set; }
		public int CodRegrasEnvioDocumentos { get; set; }
		public string DescricaoArquivo { get; set; }
		public string Imagem { get; set; }
		public byte[] ArquivoBytes { get; set; }

		/// <summary>
		/// When set, Gravar attaches the new file to this entity instead of using
		/// CodRegrasEnvioDocumentos; being internal, only this assembly can set it.
		/// </summary>
		internal TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
	}
}
