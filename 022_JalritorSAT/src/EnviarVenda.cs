/*
 * Sends a sale to a SAT device. It builds the CF-e XML from an NFe entity and pairs it with a new
 * session number. It writes the request to disk, passes it to the device, and parses the ANSI text
 * reply into a RetornoVenda. On authorization it also saves the returned XML and copies the access
 * key back onto the entity.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using Jalritor.NF_e.Entidade;
using Jalritor.SAT.Entidades;
using Jalritor.SAT.XML;

namespace Jalritor.SAT
{
	public class EnviarVenda
	{
		public RetornoVenda Enviar(NFe entNfe, ConfiguracaoSat configuracaoSat)
		{
			XmlCfeVenda xmlCfeVenda = new XmlCfeVenda();
			DadosVenda dadosVenda = new DadosVenda();
			TransmissãoSat sessao = new TransmissãoSat();
			dadosVenda.Xml = xmlCfeVenda.GerarCfe(entNfe, configuracaoSat);
			dadosVenda.NumeroSessao = sessao.GerarSessao();
			PathArquivos pathArquivos = new PathArquivos(null, null);
			// Written before the device call and named by session number, so the request stays on
			// disk even if sending throws.
			EnviarVenda.SalvarXmlNoDisco(dadosVenda.Xml, dadosVenda.NumeroSessao.ToString(), pathArquivos.vendaEnvio);
			RetornoVenda retornoVenda = new RetornoVenda();
			try
			{
				IntPtr respostaSat = sessao.EquipamentoSat(configuracaoSat).EnviarVenda(dadosVenda);
				string stringAnsi = Marshal.PtrToStringAnsi(respostaSat);
				retornoVenda = TratarRetornoSat.PegarRetornoVenda(stringAnsi);
				if (retornoVenda.Autorizado)
				{
					EnviarVenda.SalvarXmlNoDisco(retornoVenda.XmlAutorizado, retornoVenda.ChaveConsulta, pathArquivos.vendaRetornoAutorizado);
					entNfe.Ide_ChaveAcessoNFe = retornoVenda.ChaveConsulta;
					retornoVenda.Nfe = entNfe;
					return retornoVenda;
				}
			}
			catch (Exception exception)
			{
				// Rewraps any failure with the same message and keeps the original as the inner
				// exception.
				throw new Exception(exception.Message, exception);
			}
			return retornoVenda;
		}

		private static void SalvarXmlNoDisco(string xml, string nome, string path)
		{
			string caminhoArquivo = string.Concat(path, nome, ".xml");
			File.WriteAllText(caminhoArquivo, xml);
		}
	}
}
