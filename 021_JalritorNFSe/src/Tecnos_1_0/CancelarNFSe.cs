/*
 * Cancels an issued service invoice: Gera_Cancelamento maps the CAD_NFSe record into a
 * CancelarNfseEnvio request, Cancelar_NFSe serializes it to a file in the cancellation folder,
 * then signs, saves and transmits it, and ProcessaRetorno reads the reply to update the record's
 * Situacao, DataCancelamento and SituacaoInfo. The XML file is the hand-off between serialization
 * and signing, and it is deleted once the reply has been processed.
 */
using Jalritor.NFS_e.Entidade;
using System;
using System.Xml.Serialization;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using System.Text;
using System.Security.Cryptography.X509Certificates;
using Evvavex.Util;
using Jalritor.NFS_e.Tecnos_1_0.Serializacao.CancelarNfseEnvio;

namespace Jalritor.NFS_e.Tecnos_1_0
{
    class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        /// <summary>
        /// The steps run in a fixed order (build, serialize, sign, save, transmit, read the reply),
        /// and the nfse argument is changed in place.
        /// </summary>
        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            CancelarNfseEnvio cancelarNfseEnvio = Gera_Cancelamento(nfse);

            // For note number 15 and company code 3 this gives "cancelamento_nfse_15_3.xml", so a
            // later cancellation of the same note for the same company overwrites the file.
            string nomeArquivoCancelamento = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoArquivoCancelamento = path_Arquivos.NFSe_Cancelamento + @"\" + nomeArquivoCancelamento;

            XmlSerializer serializer = new XmlSerializer(typeof(CancelarNfseEnvio));
            Stream fs = new FileStream(caminhoArquivoCancelamento, FileMode.Create);
            StreamWriter sw = new StreamWriter(fs, Encoding.UTF8);
            serializer.Serialize(fs, cancelarNfseEnvio);
            fs.Close();

            if (File.Exists(caminhoArquivoCancelamento)) // Assinando arquivo de cancelamento
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(caminhoArquivoCancelamento);
                // XmlSerializer writes an XML declaration as the first node, so ChildNodes[1] is
                // the root element whose children get their characters substituted.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // The signature covers the InfPedidoCancelamento element, found through its "Id"
                // attribute, which Gera_Cancelamento fills with the protocol number.
                List<string> tagsSemTagAssinatura = new List<string>(new string[] { "InfPedidoCancelamento" });

                AssinarNFSe assinarNFSe = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, _servicoNfse as SIS_ServicoNFSe);
                xmlDoc = assinarNFSe.Assinar(xmlDoc, tagsSemTagAssinatura, "Id");

                xmlDoc.Save(caminhoArquivoCancelamento);

                Transmissao transmissao = new Transmissao(_servicoNfse as SIS_ServicoNFSe, certificado);
                string xmlRetorno = transmissao.Cancelar(xmlDoc);

                ProcessaRetorno(xmlRetorno, nfse);
                // Terminou todo o processamento dos arquivos xml, entao deleta o arquivo gerado temporariamente
                File.Delete(caminhoArquivoCancelamento);
            }
        }

        /// <summary>
        /// The reply is only read for its tag names, so namespaces and nesting are not taken into
        /// account.
        /// </summary>
        void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            xmlRetorno = UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
                
            XmlDocument arqXML = new XmlDocument();
            arqXML.LoadXml(xmlRetorno);

            string dataCancelamento = string.Empty;

            // DataHora is checked before DataHoraCancelamento, so when both are present the first
            // DataHora wins.
            if (arqXML.GetElementsByTagName("DataHora").Count > 0)
            {
                dataCancelamento = arqXML.GetElementsByTagName("DataHora")[0].InnerText;
            }
            else if (arqXML.GetElementsByTagName("DataHoraCancelamento").Count > 0)
            {
                dataCancelamento = arqXML.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
            }

            if (dataCancelamento != string.Empty)
            {
                DateTime dtCancelamento;
                // A date text that does not parse still counts as a cancellation and takes the
                // current time.
                nfse.DataCancelamento = DateTime.TryParse(dataCancelamento, out dtCancelamento) ? dtCancelamento : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }

            // Any Codigo element switches the record to Inconformidade, which replaces a Cancelado
            // set just above.
            if (arqXML.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                int registrosErro = arqXML.GetElementsByTagName("Codigo").Count;
                for (int i = 0; i < registrosErro; i++)
                {
                    string codigo = arqXML.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    string mensagem = arqXML.GetElementsByTagName("Mensagem")[i].InnerText;
                    string correcao = "";
                    if (arqXML.GetElementsByTagName("Correcao").Count > i)
                        correcao = arqXML.GetElementsByTagName("Correcao")[i].InnerText;

                    // Because Situacao was just set to Inconformidade, the first E0078 code sets
                    // Cancelado with the current time, replacing any date parsed from the reply.
                    if (codigo.Equals("E0078"))
                    {
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                        {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            nfse.DataCancelamento = DateTime.Now;
                        }
                    }

                    // Messages are appended to whatever SituacaoInfo already holds, one per line.
                    // For two codes the result is "Erro:A | …" on one line and "Erro:B | …" on the
                    // next.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }
            }
        }

        /// <summary>
        /// Builds only the request object; it does not check whether the note was actually issued.
        /// </summary>
        CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
        {
            CancelarNfseEnvio cancelarNfse = new CancelarNfseEnvio();

            cancelarNfse.Pedido = new CancelarNfseEnvioPedido();
            cancelarNfse.Pedido.InfPedidoCancelamento = new CancelarNfseEnvioPedidoInfPedidoCancelamento();
            var infPedidoCancelamento = cancelarNfse.Pedido.InfPedidoCancelamento;

            infPedidoCancelamento.CodigoCancelamento = ConversorHelper.Byte(nfse.CodigoCancelamento);
            infPedidoCancelamento.Id = string.Format("{0}", nfse.NumeroProtocolo);
            infPedidoCancelamento.MotivoCancelamento = nfse.MotivoCancelamento;

            var identificacaoNfse = infPedidoCancelamento.IdentificacaoNfse = new CancelarNfseEnvioPedidoInfPedidoCancelamentoIdentificacaoNfse();
            var cpfcnpj = new CancelarNfseEnvioPedidoInfPedidoCancelamentoIdentificacaoNfseCpfCnpj();
            cpfcnpj.Cnpj = Convert.ToUInt64(nfse.Emi_CPF_CNPJ);
            
            identificacaoNfse.CpfCnpj = cpfcnpj;
            // CodigoMunicipio is always sent as 0.
            identificacaoNfse.CodigoMunicipio = 0;
            ulong im = 0;
            // An empty or non-numeric municipal registration becomes 0 instead of raising an
            // error.
            identificacaoNfse.InscricaoMunicipal = (ulong)(ulong.TryParse(nfse.Emi_Inscricao_Municipal, out im) ? im : 0);
            // Convert.ToUInt64 throws for a note number that is negative or not numeric.
            identificacaoNfse.Numero = Convert.ToUInt64(nfse.NumeroNFSe);

            return cancelarNfse;
        }
    }
}
