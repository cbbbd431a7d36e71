/*
 * Reads the XML reply to an asynchronous batch submission. It either stores the reply's protocol
 * number on the given Reinf entity or throws a RegraDeNegocioException carrying the reply's error.
 * RetornoEnvioLote deserializes the reply and reads its status block. It takes the protocol only
 * when the response code is 1 and reception data is present. Otherwise the first listed
 * occurrence, or else the status code and description, becomes the exception message.
 */
using System;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.EFDReinf.Entidade;

namespace Jalritor.EFDReinf
{
    public class ProcessarRetornoEnvioLote
    {
        public ProcessarRetornoEnvioLote() { }

        public static void RetornoEnvioLote(ref Jalritor.EFDReinf.Entidade.Reinf reinf, System.Xml.XmlDocument xmlRetorno)
        {
            string Protocolo = string.Empty;

            Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf Retorno = Evvavex.Serialization.Xml.XmlHelper.Deserialize<Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.Reinf>(xmlRetorno);
            Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono RetornoLoteEventosAssincrono = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono();
            RetornoLoteEventosAssincrono = Retorno.retornoLoteEventosAssincrono;
            Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus Status = new Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.TStatus();
            Status = RetornoLoteEventosAssincrono.status;

            // If the code is 1 but reception data is absent and no occurrences are listed, nothing
            // is thrown and the protocol stays the empty string.
            if (Retorno != null)
                if (Status.cdResposta.ToString().Equals("1") && Retorno.retornoLoteEventosAssincrono.dadosRecepcaoLote != null)
                    Protocolo = Retorno.retornoLoteEventosAssincrono.dadosRecepcaoLote.protocoloEnvio;
                else
                    if (Status.ocorrencias != null)
                    {
                        Jalritor.EFDReinf.Schemas.v2_01_02.retornoLoteEventosAssincrono.TOcorrenciasOcorrencia[] Erros = Status.ocorrencias;
                        // Only the first occurrence is reported; for example, codigo 10 with
                        // descricao "Falha" gives the message "10-Falha".
                        throw new RegraDeNegocioException(string.Format("{0}-{1}", Erros[0].codigo, Erros[0].descricao));
                    }
                    else if (Status.cdResposta != 1)
                        throw new RegraDeNegocioException(string.Format("Erro: {0}-{1}", Status.cdResposta, Status.descResposta));

            // Reached on success and in the silent case above, so an empty ProtocoloEnvioLote
            // means no protocol came back.
            reinf.ProtocoloEnvioLote = Protocolo;
        }
    }
}
