/*
 * Builds, signs and sends a WebISS 2.02 cancellation request for one NFS-e, then writes the
 * outcome back onto that CAD_NFSe. Gera_Cancelamento builds the request object, which is
 * serialized to a work file in the cancellation folder. The file is reloaded as an XmlDocument,
 * its text nodes are cleaned, and the InfPedidoCancelamento element is signed through its Id
 * attribute. The signed XML is saved and sent through Transmissao.Cancelar, and ProcessaRetorno
 * reads the reply. The work file is deleted only after the reply has been processed without an
 * exception.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.WebISS_2_02.Serializacao;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.WebISS_2_02
{
    /// <summary>
    /// _servicoNfse, which Transmissao uses, is not declared here, so it comes from the base
    /// Cancelar that receives the constructor argument.
    /// </summary>
    class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) { }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            CancelarNfseEnvio cancelamentoEnvio = Gera_Cancelamento(nfse);
            // For example, note 15 of company 3 gives "cancelamento_nfse_15_3.xml". Two
            // cancellations of the same note and company write to the same file.
            string nomeXMLGeradoTortafen = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivoConsulta = path_Arquivos.NFSe_Cancelamento + "\\" + nomeXMLGeradoTortafen;
            XmlSerializer serializer = new XmlSerializer(typeof(CancelarNfseEnvio));
            // FileMode.Create replaces any leftover file of that name. The stream is closed before
            // the file is reloaded, so Load can open it again.
            Stream fs = new FileStream(arquivoConsulta, FileMode.Create);
            StreamWriter streamWriter = new StreamWriter(fs, Encoding.UTF8);
            serializer.Serialize(fs, cancelamentoEnvio);
            fs.Close();
            if (File.Exists(arquivoConsulta))
            {
                // Alterado o uso da classe EntityXmlDocument para XmlDocument por causa que EntityXmlDocument adiona sufixo "p1:" nos namespaces.
                // A tag Signature estava com p1 e assim gerava erro ao validar esta tag com o metodo GetPublicKey, no script XML, foi identificado o 
                // seguinte erro: A chamada TransformPostLoadData no método de transformação 'http://www.w3.org/2000/09/xmldsig#RSA-SHA1' falhou.
                XmlDocument docArquivo = new XmlDocument();
                docArquivo.PreserveWhitespace = false;
                docArquivo.Load(arquivoConsulta);
                // XmlSerializer writes an XML declaration first, so ChildNodes[1] is the root
                // element, and the cleaning runs over its children before signing.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(docArquivo.ChildNodes[1].ChildNodes);

                // Only InfPedidoCancelamento is signed, and the signature is tied to it through
                // the "Id" attribute that Gera_Cancelamento sets to "C" plus the NFS-e number.
                List<string> _tagsAssinatura = new List<string>() { "InfPedidoCancelamento" };
                var assinarNFSe = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);
                docArquivo = assinarNFSe.Assinar(docArquivo, _tagsAssinatura, "Id");

                // The signed document overwrites the work file before sending. If transmission or
                // parsing throws, the file stays on disk.
                docArquivo.Save(arquivoConsulta);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.Cancelar(docArquivo);
                ProcessaRetorno(xmlRetorno, nfse);

                //Excluir XML Gerado
                File.Delete(arquivoConsulta);
            }
        }
        /// <summary>
        /// Parses the cancellation reply. A DataHora element is preferred over
        /// DataHoraCancelamento; finding either marks the note Cancelado. Any Codigo element then
        /// turns the status into Inconformidade and appends every error to SituacaoInfo.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            string dataHoraCancelamento = string.Empty;
            if (doc.GetElementsByTagName("DataHora").Count > 0)
            {
                dataHoraCancelamento = doc.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (doc.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                dataHoraCancelamento = doc.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }
            if (dataHoraCancelamento != string.Empty)
            {
                DateTime data;
                // TryParse uses the current culture; a date it cannot read is replaced by the
                // current time, and the note is still marked cancelled.
                nfse.DataCancelamento = DateTime.TryParse(dataHoraCancelamento, out data) ? data : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            // This runs even after a date was found, so reply errors override the Cancelado status
            // set above, except where an E79 code restores it.
            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                int count = doc.GetElementsByTagName("Codigo").Count;
                for (var i = 0; i < count; i++)
                {
                    var codErro = doc.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    // Mensagem is read by the same index as Codigo, so the reply must carry them
                    // in matching counts. Correcao, when it exists, is read from Codigo's parent.
                    var mensagemErro = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                    var correcao = "";
                    var noPai = doc.GetElementsByTagName("Codigo")[i].ParentNode as XmlElement;
                    var noCorrecao = noPai != null ? noPai.GetElementsByTagName("Correcao") : null;
                    if (noCorrecao != null && noCorrecao.Count>0)
                        correcao = noCorrecao[0].InnerText;

                    if (codErro.Equals("E79"))
                    {
                        // The status was set to Inconformidade just above, so every E79 sets
                        // Cancelado; DataCancelamento takes the current time only when the reply
                        // held no date.
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                        {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            if (dataHoraCancelamento == string.Empty)
                                nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // SituacaoInfo is not cleared first, so the first error is appended to
                    // whatever text the note already held. Later errors follow on new lines, e.g.
                    // two codes give "Erro:A | …" then "Erro:B | …".
                    if(i>0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codErro, mensagemErro, correcao);
                }
            }
        }
        /// <summary>
        /// Builds the cancellation request from the note's reason code, NFS-e number, issuer
        /// document, city and municipal registration.
        /// </summary>
        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            var XMLGerar = new CancelarNfseEnvio();

            var Pedido = new tcPedidoCancelamento();
            XMLGerar.Pedido = Pedido;
            Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();

            var InfPedidoCancelamento = Pedido.InfPedidoCancelamento;

            // A value outside the sbyte range of -128 to 127 makes Convert.ToSByte throw, and
            // nothing is written.
            InfPedidoCancelamento.CodigoCancelamento = Convert.ToSByte(nfse.CodigoCancelamento);
            // XmlSerializer omits CodigoCancelamento unless its matching Specified flag is true.
            InfPedidoCancelamento.CodigoCancelamentoSpecified = true;
            // For example, NFS-e number "123" gives Id "C123", which is the element the signature
            // references.
            InfPedidoCancelamento.Id = string.Format("C{0}", nfse.NumeroNFSe);

            var IdentificacaoNfse = InfPedidoCancelamento.IdentificacaoNfse = new tcIdentificacaoNfse();

            // More than 11 characters counts as a CNPJ, e.g. 14 digits gives Cnpj and 11 gives
            // Cpf. Every character counts toward the length, including any punctuation.
            var tcCpfCnpj = new tcCpfCnpj {ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ};
            IdentificacaoNfse.CpfCnpj = tcCpfCnpj;
            IdentificacaoNfse.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            IdentificacaoNfse.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            IdentificacaoNfse.Numero = nfse.NumeroNFSe;
            return XMLGerar;
        }
    }
}
