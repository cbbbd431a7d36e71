/*
 * Turns a CAD_NFSe into a signed cancellation request, then writes the provider's answer back onto
 * that same object. Cancelar_NFSe keeps a fixed order: Gera_Cancelamento builds the object, the
 * serializer writes it to disk, and the file is reloaded, adjusted, signed and saved again. Only
 * after that is the declaration dropped in memory and the request sent. ProcessaRetorno returns
 * nothing and changes only Situacao, DataCancelamento and SituacaoInfo on the nfse it is given.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IssNet_2_04.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.IssNet_2_04
{
    /// <summary>
    /// Cancels an NFS-e: the ABRASF cancellation request (CancelarNfseEnvio) is written to the
    /// cancellation folder, its InfPedidoCancelamento is signed and sent through
    /// Transmissao.Cancelar, and the answer marks the note cancelled or lists the errors.
    /// </summary>
    internal class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            CancelarNfseEnvio cancelamento = Gera_Cancelamento(nfse);

            // The name comes from NumeroNota and CodEmpresas, e.g. 123 and 7 give
            // cancelamento_nfse_123_7.xml. FileMode.Create overwrites an earlier attempt for the
            // same note and company.
            string caminho = path_Arquivos.NFSe_Cancelamento + "\\" + string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            XmlSerializer serializador = new XmlSerializer(typeof(CancelarNfseEnvio));
            using (Stream arquivo = new FileStream(caminho, FileMode.Create))
                serializador.Serialize(arquivo, cancelamento);

            XmlDocument docXML = new XmlDocument();
            docXML.PreserveWhitespace = false;
            docXML.Load(caminho);
            // ChildNodes[1] is the root element, because node 0 is the declaration the serializer
            // wrote. The helper runs before signing, so whatever it changes is covered by the
            // signature.
            Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(docXML.ChildNodes[1].ChildNodes);

            var assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_cancelar_nfse, null);
            // Signs the InfPedidoCancelamento element through its Id attribute, which holds the
            // "C" plus NumeroNFSe value set by Gera_Cancelamento.
            docXML = assinar.Assinar(docXML, new System.Collections.Generic.List<string> { "InfPedidoCancelamento" }, "Id");
            // The signed copy on disk keeps its declaration, because the removal below happens
            // afterwards and in memory only.
            docXML.Save(caminho);

            // The request goes inside the SOAP envelope as bare XML, without the declaration the
            // serializer wrote (as the batch and the queries send theirs).
            if (docXML.FirstChild is XmlDeclaration)
                docXML.RemoveChild(docXML.FirstChild);

            var transmissao = new Transmissao(_servicoNfse, certificado);
            ProcessaRetorno(transmissao.Cancelar(docXML), nfse);
        }

        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            XmlDocument retorno = new XmlDocument();
            retorno.LoadXml(AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno));

            string dataHora = string.Empty;
            // DataHora is tried before DataHoraCancelamento, each read from its first occurrence
            // anywhere in the answer. A non-empty date counts as success, and the error codes are
            // then not read at all.
            if (retorno.GetElementsByTagName("DataHora").Count > 0)
                dataHora = retorno.GetElementsByTagName("DataHora")[0].InnerText;
            else if (retorno.GetElementsByTagName("DataHoraCancelamento").Count > 0)
                dataHora = retorno.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;

            if (dataHora != string.Empty)
            {
                // A date that fails to parse still marks the note cancelled, stamped with the
                // current time instead.
                nfse.DataCancelamento = DateTime.TryParse(dataHora, out DateTime data) ? data : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                return;
            }

            int erros = retorno.GetElementsByTagName("Codigo").Count;
            // With neither a date nor any Codigo, the note is left exactly as it was.
            if (erros == 0)
                return;

            nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
            for (int i = 0; i < erros; i++)
            {
                string codigo = retorno.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                // Mensagem and Correcao are paired with Codigo by their position in the whole
                // answer. When there are fewer of them, the missing text becomes empty.
                string mensagem = retorno.GetElementsByTagName("Mensagem").Count > i ? retorno.GetElementsByTagName("Mensagem")[i].InnerText : string.Empty;
                string correcao = retorno.GetElementsByTagName("Correcao").Count > i ? retorno.GetElementsByTagName("Correcao")[i].InnerText : string.Empty;

                // E79: the note was already cancelled.
                if (codigo.Equals("E79") && nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                {
                    nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                    nfse.DataCancelamento = DateTime.Now;
                }

                // SituacaoInfo is appended to, never cleared. The newline only separates entries
                // of this answer, so two errors give "Erro:E10 | …", a line break, then "Erro:E79
                // | …".
                if (i > 0)
                    nfse.SituacaoInfo += Environment.NewLine;
                nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
            }
        }

        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            CancelarNfseEnvio cancelamento = new CancelarNfseEnvio();
            cancelamento.Pedido = new tcPedidoCancelamento();
            tcInfPedidoCancelamento infPedido = cancelamento.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();
            // NumeroNFSe "145" gives the Id "C145", which is the value the signature references.
            infPedido.Id = string.Format("C{0}", nfse.NumeroNFSe);
            // Convert throws when the code falls outside the sbyte range. The Specified flag has
            // to be true, or the serializer leaves CodigoCancelamento out.
            infPedido.CodigoCancelamento = Convert.ToSByte(nfse.CodigoCancelamento);
            infPedido.CodigoCancelamentoSpecified = true;

            var identificacao = infPedido.IdentificacaoNfse = new tcIdentificacaoNfse();
            // Count() counts every character, punctuation included. Eleven or fewer go out as Cpf
            // and more as Cnpj, so a 14-digit CNPJ is sent as Cnpj.
            identificacao.CpfCnpj = new tcCpfCnpj
            {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() <= 11 ? ItemChoiceType.Cpf : ItemChoiceType.Cnpj,
                Item = nfse.Emi_CPF_CNPJ
            };
            identificacao.Numero = nfse.NumeroNFSe;
            identificacao.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            identificacao.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;

            return cancelamento;
        }
    }
}
