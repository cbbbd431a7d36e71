/*
 * Cancels an issued NFS-e with a municipal web service. Cancelar_NFSe runs four steps in order:
 * build and sign a cancellation request from the invoice's issuer data, store it on the invoice
 * and on disk, transmit it, and update the invoice from the reply. The invoice (Nfse),
 * certificate, service settings and output paths come from the base class and are shared by every
 * step.
 */
using Evvavex.Serialization.Xml;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Ginfes_1_0.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NFS_e.Ginfes_1_0
{
    internal sealed class CancelarNFSe : CancelarV2
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNfse, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos) : base(servicoNfse, nfse, certificado, path_Arquivos)
        {
        }

        /// <summary>
        /// Signing happens inside GerarClasseCancelarNfseEnvio, so both the stored copy and the
        /// transmitted request are the signed version.
        /// </summary>
        public override void Cancelar_NFSe()
        {
            CancelarNfseEnvio cancelarNfseEnvio = GerarClasseCancelarNfseEnvio();

            SalvaClasseEnvioPrefeitura(cancelarNfseEnvio);

            CancelarNfseResposta cancelarNfseResposta = TransmitirCancelamento(cancelarNfseEnvio);

            ProcessarRetornoCancelamentoPrefeitura(cancelarNfseResposta);
        }

        /// <summary>
        /// A reply falls into one of three cases: it has messages, it has a confirmation with a
        /// date, or it has neither, which throws. Messages are joined one per line, e.g. code E1
        /// with message X and correction Y becomes "E1 | X Correção: Y".
        /// </summary>
        private void ProcessarRetornoCancelamentoPrefeitura(CancelarNfseResposta cancelarNfseResposta)
        {
            tcMensagemRetorno[] listaMensagemRetorno = cancelarNfseResposta?.ListaMensagemRetorno?.MensagemRetorno;

            if (listaMensagemRetorno != null && listaMensagemRetorno.Any())
            {
                Nfse.SituacaoInfo = string.Join(Environment.NewLine, listaMensagemRetorno.Select(s => s?.Codigo + " | " + s?.Mensagem + " Correção: " + s?.Correcao));

                // A note already reported as cancelled is marked cancelled. It gets the local time
                // only if it was not already cancelled, so an earlier cancellation date is kept.
                if (listaMensagemRetorno.Any(x => x?.Mensagem?.Contains("Situação atual Cancelada") == true))
                {
                    if (Nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                    {
                        Nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                        Nfse.DataCancelamento = DateTime.Now;
                    }
                }
            }
            else if (cancelarNfseResposta?.Cancelamento?.Confirmacao?.InfConfirmacaoCancelamento.DataHora is DateTime dataHoraCancelamento)
            {
                // The server's own timestamp is used here rather than the local clock.
                Nfse.DataCancelamento = dataHoraCancelamento;
                Nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }
            else
            {
                throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada.");
            }
        }

        private CancelarNfseEnvio GerarClasseCancelarNfseEnvio()
        {
            tcIdentificacaoNfse identificacaoNfse = new tcIdentificacaoNfse()
            {
                Cnpj = Nfse.Emi_CPF_CNPJ,
                CodigoMunicipio = Nfse.Emi_Cod_MunicipioIBGE,
                InscricaoMunicipal = Nfse.Emi_Inscricao_Municipal,
                Numero = Nfse.NumeroNFSe
            };

            tcInfPedidoCancelamento infPedidoCancelamento = new tcInfPedidoCancelamento()
            {
                Id = "C" + Nfse.NumeroNFSe,
                CodigoCancelamento = Nfse.CodigoCancelamento.ToString(),
                IdentificacaoNfse = identificacaoNfse
            };

            tcPedidoCancelamento pedidoCancelamento = new tcPedidoCancelamento()
            {
                InfPedidoCancelamento = infPedidoCancelamento
            };

            var cancelarNfseEnvio = new CancelarNfseEnvio
            {
                Pedido = pedidoCancelamento
            };

            // Signing replaces the request object through ref.
            AssinarClasseCancelamentoPrefeitura(ref cancelarNfseEnvio);

            return cancelarNfseEnvio;
        }

        private CancelarNfseResposta TransmitirCancelamento(CancelarNfseEnvio cancelarNfseEnvio)
        {
            return new Transmissao(ServicoNfse, Certificado).CancelarNfse(cancelarNfseEnvio);
        }

        /// <summary>
        /// Serializes the request, signs its InfPedidoCancelamento element, and reads the signed
        /// XML back into a new object. If that read fails, the caller keeps the unsigned object.
        /// </summary>
        private void AssinarClasseCancelamentoPrefeitura(ref CancelarNfseEnvio cancelarNfseEnvio)
        {
            XmlDocument cancelamentoXML = XmlHelper.Serialize(cancelarNfseEnvio);
            var assinador = new AssinarNFSe(Certificado, TipoServicoNFSe.Servico_cancelar_nfse, null);

            assinador.Assinar(cancelamentoXML, new System.Collections.Generic.List<string>() { "InfPedidoCancelamento" }, string.Empty);

            if (XMLHelper.TryDeserializeXml(cancelamentoXML.OuterXml, out CancelarNfseEnvio envio))
            {
                cancelarNfseEnvio = envio;
            }
        }

        private void SalvaClasseEnvioPrefeitura(CancelarNfseEnvio cancelarNfseEnvio)
        {
            XmlDocument cancelamentoXML = XmlHelper.Serialize(cancelarNfseEnvio);
            // Index 1 needs the document to have at least two top-level nodes.
            TextoHelper.SubstituiCaracteresHTML(cancelamentoXML.ChildNodes[1].ChildNodes);
            // RetornoXML receives the text after character substitution. The disk file below is
            // serialized again from the object, so it does not carry that substitution.
            Nfse.RetornoXML = cancelamentoXML.OuterXml;
            // With NumeroNota 45 and CodEmpresas 2, the file is named cancelamento_nfse_45_2.xml.
            string pathCancelamento = Path.Combine(PathArquivos.NFSe_Cancelamento, string.Format("cancelamento_nfse_{0}_{1}.xml", Nfse.NumeroNota, Nfse.CodEmpresas));
            XMLHelper.SalvaClasseDiscoSerializadaXml(pathCancelamento, cancelarNfseEnvio);
        }
    }
}
