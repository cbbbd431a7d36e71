/*
 * Builds a cancellation request for a service invoice, writes it to an XML file, signs it, sends
 * it and records the outcome on the invoice. Cancelar_NFSe drives the steps in order:
 * Gera_Cancelamento fills the request object and XmlSerializer writes it to disk. The file is then
 * reloaded, cleaned of HTML characters and signed over the InfPedidoCancelamento element, after
 * which Transmissao sends it and ProcessaRetorno reads the reply. The CAD_NFSe passed in carries
 * the result, since ProcessaRetorno sets its Situacao, DataCancelamento and SituacaoInfo instead
 * of returning a value.
 */
namespace Jalritor.NFS_e.NotaCarioca_1_0 {
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Security.Cryptography.X509Certificates;
    using System.Xml;
    using System.Xml.Serialization;

    using Evvavex.Util;

    using Jalritor.NFS_e.Entidade;
    using Jalritor.NFS_e.NotaCarioca_1_0.Serializacao.servico_nfse;
    using Jalritor.NFS_e.UtilNfse;

    internal class CancelarNFSe : Cancelar {

        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) {
        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos) {
            CancelarNfseEnvio cancelarNfseEnvio = Gera_Cancelamento(nfse);

            // Generate an instance of the serializer  
            string nomeXml = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The name combines NumeroNota and CodEmpresas, and FileMode.Create below overwrites
            // any earlier file with that name.
            string pathXml = path_Arquivos.NFSe_Cancelamento + "\\" + nomeXml;
            XmlSerializer serializer = new XmlSerializer(typeof(CancelarNfseEnvio));
            Stream file = new FileStream(pathXml, FileMode.Create);
            StreamWriter xml = new StreamWriter(file, System.Text.Encoding.UTF8);
            serializer.Serialize(file, cancelarNfseEnvio);
            file.Close();

            if (File.Exists(pathXml)) {
                // Carrega o arquivo XML gerado  
                XmlDocument xmlDocDPS = new XmlDocument();
                xmlDocDPS.PreserveWhitespace = false;
                xmlDocDPS.Load(pathXml);

                // Remove os caracteres HTML  
                TextoHelper.SubstituiCaracteresHTML(xmlDocDPS.ChildNodes[1].ChildNodes);

                List<string> namespacesFilhos = new List<string>() { "InfPedidoCancelamento" };
                AssinarNFSe assinarNFSe = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // The signer gets the InfPedidoCancelamento element and the Id attribute, whose
                // value Gera_Cancelamento set to C followed by the invoice number.
                xmlDocDPS = assinarNFSe.Assinar(xmlDocDPS, namespacesFilhos, "Id");

                // Grava o arquivo XML atualizado  
                xmlDocDPS.Save(pathXml);

                // Envia o pedido de cancelamento  
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.Cancelar(xmlDocDPS);

                ProcessaRetorno(xmlRetorno, nfse);

                // The file is deleted only after the reply is processed, so an exception from
                // signing, sending or parsing leaves it on disk.
                File.Delete(pathXml);
            }
        }

        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse) {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlResposta = new XmlDocument();
            xmlResposta.LoadXml(xmlRetorno);


            string dataCancelamento = string.Empty;
            // DataHora is used when both tags are present. With neither, dataCancelamento stays
            // empty and the status is not changed at this step.
            if (xmlResposta.GetElementsByTagName("DataHora").Count > 0) {
                dataCancelamento = xmlResposta.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (xmlResposta.GetElementsByTagName("DataHoraCancelamento").Count > 0) {
                dataCancelamento = xmlResposta.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }

            if (dataCancelamento != string.Empty) {
                // A date that fails to parse falls back to the current local time rather than
                // raising an error.
                DateTime dataCancelamentoUTC = DateTime.TryParse(dataCancelamento, out dataCancelamentoUTC) ? dataCancelamentoUTC : DateTime.Now;
                nfse.DataCancelamento = dataCancelamentoUTC;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            // Any Codigo element marks the invoice Inconformidade, overriding a Cancelado set just
            // above. For example, a reply with DataHora and code E79 goes to Cancelado, then
            // Inconformidade, then back to Cancelado with the reply's date kept.
            if (xmlResposta.GetElementsByTagName("Codigo").Count > 0) {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                int qntErros = xmlResposta.GetElementsByTagName("Codigo").Count;
                for (int i = 0; i < qntErros; i++) {
                    string cod = xmlResposta.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    // Mensagem is read at the same index as Codigo, so the reply must hold at
                    // least as many Mensagem elements. Correcao may have fewer elements, and a
                    // missing one gives an empty string.
                    string mensagem = xmlResposta.GetElementsByTagName("Mensagem")[i].InnerText;
                    string correcao = "";

                    if (xmlResposta.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlResposta.GetElementsByTagName("Correcao")[i].InnerText;

                    // E79 is the one code that still ends as Cancelado. Situacao was set to
                    // Inconformidade just before, so this branch always runs; it stamps
                    // DataCancelamento with the current local time only when the reply had no date.
                    if (cod.Equals("E79"))
                    {
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado) {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            if (dataCancelamento == string.Empty)
                                nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // SituacaoInfo is appended to, not reset, so text already on the invoice stays
                    // in front. Each entry after the first starts on a new line.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}",
                        cod, mensagem,
                        correcao);
                }
            }
        }



        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse) {
            CancelarNfseEnvio cancelarNfseEnvio = new CancelarNfseEnvio();
            cancelarNfseEnvio.Pedido = new tcPedidoCancelamento();
            cancelarNfseEnvio.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();
            tcInfPedidoCancelamento infPedidoCancelamento = cancelarNfseEnvio.Pedido.InfPedidoCancelamento;
            
            infPedidoCancelamento.CodigoCancelamento = nfse.CodigoCancelamento.ToString();
            // For NumeroNFSe 123 the Id is C123, the value the signature refers to.
            infPedidoCancelamento.Id = string.Format("C{0}",nfse.NumeroNFSe);
            
            tcIdentificacaoNfse infPedidoCancelamentoIdentificacaoNfse =
                infPedidoCancelamento.IdentificacaoNfse = new tcIdentificacaoNfse();
            
            infPedidoCancelamentoIdentificacaoNfse.Cnpj = nfse.Emi_CPF_CNPJ;
            infPedidoCancelamentoIdentificacaoNfse.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            infPedidoCancelamentoIdentificacaoNfse.InscricaoMunicipal =
                nfse.Emi_Inscricao_Municipal;
            infPedidoCancelamentoIdentificacaoNfse.Numero = nfse.NumeroNFSe;

            return cancelarNfseEnvio;
        }
    }
}
