/*
 * Associates the AC signature with the SAT equipment: it sends the activation code, the CNPJ pair
 * and the signature, reads the returned pointer as an ANSI string, and parses that string into a
 * RetornoAssociarAssinatura.
 */
using Jalritor.SAT.Entidades;
using System;

namespace Jalritor.SAT
{
	public class AssinaturaAC
	{
		public RetornoAssociarAssinatura AssociarAssinaturaAc(ConfiguracaoSat configuracaoSat)
		{
			try
			{
				TransmissãoSat transmissaoSat = new TransmissãoSat();
				// The CNPJ argument is the software-house CNPJ followed directly by the client
				// CNPJ, with no separator. A new session number is generated for each call.
				var pRetorno = transmissaoSat.EquipamentoSat(configuracaoSat).AssociarAssinaturaSAT(transmissaoSat.GerarSessao(), configuracaoSat.CodigoAtivacao, configuracaoSat.CnpjSoftwareHouse + configuracaoSat.CnpjCliente, configuracaoSat.AssinaturaAC);
				var RetornoConsulta = (System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pRetorno));

				RetornoAssociarAssinatura retornoSat = TratarRetornoSat.PegarRetornoAssociarAssinatura(RetornoConsulta);

				return retornoSat;
			}
			catch (Exception ex)
			{
				throw new Exception(ex.Message, ex);
			}
		}
	}
}
