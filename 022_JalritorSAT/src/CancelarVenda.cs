/*
 * Cancels a SAT sale. It builds the cancellation XML for the given access key and bundles it with
 * the key and a new session number. It then sends this to the equipment and parses the ANSI reply
 * into a RetornoCancelamento.
 */
using Jalritor.SAT.Entidades;
using Jalritor.SAT.XML;
using System;

namespace Jalritor.SAT
{
	public class CancelarVenda
	{
		public RetornoCancelamento Cancelar(string chaveAcessoCfe, ConfiguracaoSat configuracaoSat)
		{

			var xmlCfeCancelamento = new XmlCfeCancelamento();
			DadosCancelamento dadosCancelamento = new DadosCancelamento();
			TransmissãoSat transmissaoSat = new TransmissãoSat();

			dadosCancelamento.Xml = xmlCfeCancelamento.GerarXml(chaveAcessoCfe, configuracaoSat);
			dadosCancelamento.Chave = chaveAcessoCfe;
			dadosCancelamento.NumeroSessao = transmissaoSat.GerarSessao();

			RetornoCancelamento retornoCancelamento = new RetornoCancelamento();

			// Only the device call and the parsing of its reply are inside the try. Errors from
			// XML generation or session creation reach the caller unwrapped.
			try
			{
				var pRetorno = transmissaoSat.EquipamentoSat(configuracaoSat).CancelarVenda(dadosCancelamento);
				var RetornoConsulta = (System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pRetorno));
				retornoCancelamento = TratarRetornoSat.PegarRetornoCancelamento(RetornoConsulta);
			}
			catch (Exception ex)
			{
				throw new Exception(ex.Message, ex);
			}
			return retornoCancelamento;
		}
	}
}
