/*
 * Cancels an issued NFS-e with the Equiplano 1.00 service. Cancelar_NFSe builds the request object
 * from the note and serializes it to a file. It then replaces special characters, signs the
 * prestador element with the caller's certificate, saves the signed XML over the same file and
 * sends it through Transmissao. ProcessaRetorno reads the reply string and writes the outcome onto
 * the CAD_NFSe instance rather than returning it. The request file is deleted only after both the
 * call and the processing finish.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Equiplano_1_00.Serializacao.CancelarNfseEnvio;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.Equiplano_1_00
{
    /// <summary>
    /// Responsável por enviar um pedido de cancelamento de NFS-e.
    /// </summary>
    internal class CancelarNFSe : Cancelar
    {
        /// <summary>
        /// Construtor
        /// </summary>
        public CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {

        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado,
            Path_Arquivos path_Arquivos)
        {
            // The name is built from NumeroNota and CodEmpresas: note 42 of company 7 gives
            // cancelamento_nfse_42_7.xml in the NFSe_Cancelamento folder. The same path later
            // receives the signed version.
            string filePath = System.IO.Path.Combine(path_Arquivos.NFSe_Cancelamento, $"cancelamento_nfse_{nfse.NumeroNota}_{nfse.CodEmpresas}.xml");

            var xml = XMLHelper.SalvaClasseDiscoSerializadaXml(filePath, GeraCancelamento(nfse));

            // Characters are replaced before signing because the signature covers the element
            // content, and editing it afterwards would no longer match the signature.
            RemoveCaracteresEspeciais(ref xml);
            AssinaXMLEnvio(certificado, ref xml);

            // Overwrites the unsigned file written by the serializer, so the file on disk is the
            // signed request that is sent.
            xml.Save(filePath);

            ProcessaRetorno(nfse, Cancelar(certificado, xml));

            // If sending or processing throws, this line is not reached and the request file stays
            // in the folder.
            System.IO.File.Delete(filePath);
        }

        /// <summary>
        /// A reply containing dtCancelamento marks the note cancelled. A reply with listaErros only
        /// fills SituacaoInfo and leaves Situacao as it was. Any other reply changes nothing and
        /// raises no error.
        /// </summary>
        private void ProcessaRetorno(CAD_NFSe nfse, string xmlRetorno)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var xmlRetornoTratado = XMLHelper.CarregarXmlMemoria(xmlRetorno, false);

            if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "dtCancelamento"))
            {

                string DataCancelamento = XMLHelper.BuscaConteudoTag(xmlRetornoTratado, "dtCancelamento", 0);

                // If dtCancelamento is present but empty, the note is left untouched.
                if (DataCancelamento != string.Empty)
                {
                    // The date is parsed with the current culture. If it cannot be parsed, the
                    // local time of processing is stored instead, so the note is still marked
                    // cancelled.
                    nfse.DataCancelamento = DateTime.TryParse(DataCancelamento, out DateTime data) ? data : DateTime.Now;
                    nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                }
            }
            else if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "listaErros"))
            {
                var retornoDicionario = new Dictionary<string, string>();

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "erro"))
                {
                    var codigo = string.Empty;
                    var descricao = string.Empty;

                    foreach (XmlNode x in xmlRetornoTratado.GetElementsByTagName("erro"))
                    {
                        var xDocElementos = XMLHelper.CarregarXmlMemoria(x.OuterXml, false);

                        codigo = XMLHelper.BuscaConteudoTag(xDocElementos, "cdMensagem", 0);
                        descricao = XMLHelper.BuscaConteudoTag(xDocElementos, "dsMensagem", 0);

                        // Only the first message for each code is kept. For example, errors (E1,
                        // a), (E1, b), (E2, c) produce the lines "E1 | a" and "E2 | c".
                        if (!retornoDicionario.ContainsKey(codigo))
                        {
                            retornoDicionario.Add(codigo, descricao);
                        }
                    }

                    nfse.SituacaoInfo = string.Join(Environment.NewLine,
                        retornoDicionario.Select(s => s.Key + " | " + s.Value));
                }
            }
        }

        /// <summary>
        /// Identifies the provider by municipal registration, CNPJ and the service's
        /// UnidadeGestora. The note is named by NumeroNFSe, not by its RPS.
        /// </summary>
        private CancelarNfseEnvio GeraCancelamento(CAD_NFSe nfse)
        {
            var cancelarNfseEnvio = new CancelarNfseEnvio
            {
                prestador = new tcIdentificacaoPrestador
                {
                    nrInscricaoMunicipal = nfse.Emi_Inscricao_Municipal,
                    cnpj = nfse.Emi_CPF_CNPJ,
                    idEntidade = _servicoNfse.UnidadeGestora
                },
                nrNfse = nfse.NumeroNFSe,
                dsMotivoCancelamento = nfse.MotivoCancelamento
            };

            return cancelarNfseEnvio;
        }

        private string Cancelar(X509Certificate2 certificado, XmlDocument xml)
        {
            return new Transmissao(_servicoNfse, certificado).CancelarNfse(xml);
        }

        private XmlDocument RemoveCaracteresEspeciais(ref XmlDocument xml)
        {
            // An empty document is returned unchanged. Otherwise child 1 is taken as the root
            // element, which assumes the XML declaration sits at index 0.
            if (string.IsNullOrEmpty(xml.InnerXml)) return xml;

            TextoHelper.SubstituiCaracteresHTML(xml.ChildNodes[1].ChildNodes);

            return xml;
        }

        private XmlDocument AssinaXMLEnvio(X509Certificate2 certificado, ref XmlDocument xml)
        {
            if (string.IsNullOrEmpty(xml.InnerXml)) return xml; 

            // Only the prestador element is handed to the signer.
            var tags = new List<string>() { "prestador" };

            var assinatura = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps);

            return assinatura.Assinar(xml, tags, "");
        }


    }
}
