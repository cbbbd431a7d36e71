/*
 * Cancels an NFSe under the IMA 2.03 standard. It builds the cancellation request, serializes it,
 * strips the XML declaration and the xsd/xsi namespace attributes, signs it, saves it, transmits
 * it and applies the reply to the NFSe entity. Cancelar_NFSe runs these steps in a fixed order
 * around the shared field _cancelarNfseEnvio. That field is built first, replaced by the signed
 * version when signing succeeds, and then both saved and transmitted.
 */
using System;
using System.Linq;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;

using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.Entidade;

using Evvavex.Util;
using Evvavex.Serialization.Xml;
using Jalritor.NFS_e.NFSe_Services_IMA_2_03;


namespace Jalritor.NFS_e.IMA_2_03
{
    /// <summary>
    /// Cancelamento de NFSe para o padrão IMA 2.03
    /// </summary>
    sealed class CancelarNFSe : CancelarV2
    {
        /// <summary>
        /// Holds the request object; after signing it becomes the deserialized signed XML if
        /// deserialization succeeded, otherwise it stays the unsigned object.
        /// </summary>
        CancelarNfseCancelarNfseEnvio _cancelarNfseEnvio;

        internal CancelarNFSe(SIS_ServicoNFSe servicoNfse, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
            : base(servicoNfse, nfse, certificado, path_Arquivos)
        {
        }

        public override void Cancelar_NFSe()
        {
            _cancelarNfseEnvio = GerarClasseCancelarNfseEnvio();

            var xml = XmlHelper.Serialize(_cancelarNfseEnvio);
            // An empty serialization ends the call with no save, transmission or status change.
            if (string.IsNullOrWhiteSpace(xml.OuterXml))
                return;

            // Index 1 targets the second top-level node, expected to be the root after the XML
            // declaration.
            TextoHelper.SubstituiCaracteresHTML(xml.ChildNodes[1].ChildNodes);
            RemoveSchemasPadrao(xml);
            // Signing comes after the text clean-up, since editing the XML after signing would
            // break the signature.
            AssinarClasseComXml(xml);
            SalvarXMLEnvioPrefeitura(xml);

            // The field is sent rather than the XmlDocument, so it carries the signature only if
            // signing replaced it.
            var cancelarNfseResposta = TransmitirCancelamento(_cancelarNfseEnvio);
            ProcessarRetornoCancelamentoPrefeitura(cancelarNfseResposta);
        }

        void ProcessarRetornoCancelamentoPrefeitura(CancelarNfseResponseCancelarNfseResposta cancelarNfseResposta)
        {
            var listaRetornoMensagem = cancelarNfseResposta?.ListaMensagemRetorno?.MensagemRetorno;

            // A confirmation date is treated as success and takes priority over any returned
            // messages.
            if (cancelarNfseResposta?.RetCancelamento?.NfseCancelamento?.Confirmacao?.DataHora != null)
            {
                Nfse.DataCancelamento = cancelarNfseResposta.RetCancelamento.NfseCancelamento.Confirmacao.DataHora;
                Nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }
            else if (listaRetornoMensagem != null && listaRetornoMensagem.Any())
            {
                // Each message becomes one line; for example code E1, message X and correction Y
                // give "E1 | X Correção: Y".
                Nfse.SituacaoInfo = string.Join(Environment.NewLine, listaRetornoMensagem.Select(s => (s?.Codigo + " | " + s?.Mensagem + " Correção: " + s?.Correcao)));

                // A reply saying the note is already cancelled counts as success; the date is set
                // to now only if the status was not already Cancelado, so an existing date is
                // kept.
                if (listaRetornoMensagem.Any(x => x?.Mensagem?.Contains("Situação atual Cancelada") == true))
                {
                    if (Nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                    {
                        Nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                        Nfse.DataCancelamento = DateTime.Now;
                    }
                }
            }
            else
            {
                throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada.");
            }
        }

        CancelarNfseCancelarNfseEnvio GerarClasseCancelarNfseEnvio()
        {
            var envio = new CancelarNfseCancelarNfseEnvio
            {
                Pedido = new tcPedidoCancelamento
                {
                    InfPedidoCancelamento = new tcInfPedidoCancelamento()
                }
            };

            // This replaces the instance created in the initializer above.
            var infPedidoCancelamento = envio.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();

            // For note number 123 the Id is "C123"; the signer references the element through this
            // attribute.
            infPedidoCancelamento.Id = "C" + Nfse.NumeroNFSe;
            // Convert.ToSByte throws when the code falls outside -128 to 127.
            infPedidoCancelamento.CodigoCancelamento = Convert.ToSByte(Nfse.CodigoCancelamento);
            infPedidoCancelamento.CodigoCancelamentoSpecified = true;

            var identificacaoNfse = infPedidoCancelamento.IdentificacaoNfse = new tcIdentificacaoNfse();
            // Up to 11 characters is sent as a CPF and anything longer as a CNPJ, so a 14-digit
            // document goes to Cnpj.
            identificacaoNfse.CpfCnpj = Nfse.Emi_CPF_CNPJ.Length <= 11 ? new tcCpfCnpj { Cpf = Nfse.Emi_CPF_CNPJ } : new tcCpfCnpj { Cnpj = Nfse.Emi_CPF_CNPJ };
            identificacaoNfse.CodigoMunicipio = Nfse.Emi_Cod_MunicipioIBGE;
            identificacaoNfse.InscricaoMunicipal = Nfse.Emi_Inscricao_Municipal;
            identificacaoNfse.Numero = Nfse.NumeroNFSe;

            return (envio);
        }

        CancelarNfseResponseCancelarNfseResposta TransmitirCancelamento(CancelarNfseCancelarNfseEnvio cancelarNfseEnvio)
        {
            var transmissao = new Transmissao(ServicoNfse, Certificado);
            return (transmissao.CancelarNfse(cancelarNfseEnvio));
        }

        XmlDocument RemoveSchemasPadrao(XmlDocument xml)
        {
            // These are exact text matches, so a declaration written any other way is left in
            // place; each assignment reparses the document.
            xml.InnerXml = xml.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
            xml.InnerXml = xml.InnerXml.Replace("<?xml version=\"1.0\" encoding=\"utf-8\"?>", string.Empty);

            xml.InnerXml = xml.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
            xml.InnerXml = xml.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
            return (xml);
        }

        void AssinarClasseComXml(XmlDocument xml)
        {
            var assinarNFSe = new AssinarNFSe(Certificado, TipoServicoNFSe.Servico_cancelar_nfse, null);
            assinarNFSe.Assinar(xml, new List<string> { "InfPedidoCancelamento" }, "Id");

            if (XMLHelper.TryDeserializeXml(xml.OuterXml, out CancelarNfseCancelarNfseEnvio cancelarNfseCancelarNfseEnvio))
            {
                _cancelarNfseEnvio = cancelarNfseCancelarNfseEnvio;
            }
        }

        void SalvarXMLEnvioPrefeitura(XmlDocument xml)
        {
            // RetornoXML receives the signed request, not the response.
            Nfse.RetornoXML = xml.OuterXml;

            // For NumeroNota 45 and CodEmpresas 7 the file is cancelamento_nfse_45_7.xml.
            var path = Path.Combine(this.PathArquivos.NFSe_Cancelamento, string.Format(@"cancelamento_nfse_{0}_{1}.xml", Nfse.NumeroNota, Nfse.CodEmpresas));
            XMLHelper.SalvaClasseDiscoSerializadaXml(path, _cancelarNfseEnvio);
        }
    }
}
