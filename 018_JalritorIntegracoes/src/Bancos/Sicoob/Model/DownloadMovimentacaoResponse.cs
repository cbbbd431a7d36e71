/*
 * Download result: arquivo is the base64 zip and nomeArquivo is the name it is saved under.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
	class DownloadMovimentacaoResponse
	{
		public ResultadoDownloadMovimentacaoResponse resultado { get; set; }		
	}
	class ResultadoDownloadMovimentacaoResponse
	{
		public string arquivo { get; set; }
		public string nomeArquivo { get; set; }
	}
}
