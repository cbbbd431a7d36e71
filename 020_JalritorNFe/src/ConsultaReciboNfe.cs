/*
 * Queries the result of a previously submitted NF-e batch by its receipt number (nRec) and writes
 * the outcome back onto the same NFe object. ConsultaReciboNFE uses TransmitirNFe4_00 to choose
 * between two paths, 3.10 and 4.00. It builds the request with GerarXml or GerarXml_4_00 and wraps
 * it with the matching CriarEnvelope method. Only the 4.00 envelope is schema-validated before it
 * is sent. Each response goes through ProcessarRetorno, which sets cStat, Protocolo, Situacao,
 * Motivo and the authorization date on the note. ProcessarRetorno then sends an authorized note
 * with a protocol to distribution, or forces a rejected note into contingency. Any exception in
 * this chain is caught and turned into a Motivo text instead of being rethrown.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.Util;

//!!!Manual - http://www1.nfe.fazenda.gov.br/NFeSped/downloadNT/20_NT2013005_v1_30.pdf#search=consultarlotenfe
namespace Jalritor.NF_e
{
    /// <summary>
    /// Classe responsável pela Consulta do Recibo da NF-e
    /// </summary>
    public class ConsultaReciboNFe
    {
        /// <summary>
        /// Polls the service until it stops answering with cStat 105, up to a fixed number of
        /// attempts, and returns the mutated nfe.
        /// </summary>
        public NFe ConsultaReciboNFE(NFe nfe, X509Certificate2 certificado)
        {
            try
            {
                //Define URL de acordo com o ambiente
                string url = WebServiceURL.DefineURLAutorizacaoRetorno(nfe);
                // Both documents are assigned in either branch, so the validation and the loop
                // below never see an unassigned envelope.
                XmlDocument xml;
                XmlDocument envelope; 

                if (!nfe.TransmitirNFe4_00)
                {
                    //Gerar o xml com o nRecibo
                    xml = GerarXml(nfe, url);

                    //Envelopar o xml
                    envelope = CriarEnvelopeConsultaRecibo(xml, nfe.Ide_CodUFEmitente.ToString());
                }
                else
                {
                    //Gerar o xml com o nRecibo
                    xml = GerarXml_4_00(nfe, url);

                    //Envelopar o xml
                    envelope = CriarEnvelopeConsultaRecibo_4_00(xml, nfe.Ide_CodUFEmitente.ToString());
                }

                //Validar o xml com o  nRec, antes de enviar para o webservice
                if (nfe.TransmitirNFe4_00)
                    ValidarXml.ValidarXMLConsultaRecibo_4_00(envelope);

                // t counts transmissions. If every answer is 105, t goes 2, 3, 4, 5, 6, and the
                // loop breaks after the fifth send. That gives five transmissions and five
                // 3-second sleeps, the last sleep taken just before the break.
                int t = 1;
                while (true)
                {
                    Transmissao transmissao = new Transmissao();
                    // The envelope is built once and resent unchanged on every attempt. Each
                    // response overwrites XmlRetConsulta, so only the last answer is kept.
                    XmlDocument doc = transmissao.TransmitirNFE(envelope, certificado, url, null, nfe.TransmitirNFe4_00);

                    //Salva o XML de Retorno da Consulta do Recibo
                    nfe.XmlRetConsulta = doc.InnerXml;

                    //Processar o XML de Retorno
                    ProcessarRetorno(nfe, doc);
                    // This reads cStat after ProcessarRetorno, so it is the protNFe-level code
                    // when a protocol was returned, otherwise the batch-level code.
                    if (nfe.cStat.Equals("105"))
                    {
                        t++;
                        System.Threading.Thread.Sleep(3000);
                    }
                    else
                        break;

                    if (t > 5)
                        break;
                }
            }
            catch (Exception ex)
            {
                // Only Motivo is replaced here. cStat, Situacao and the other fields keep whatever
                // an earlier successful attempt set, or their previous values.
                nfe.Motivo = "Erro: Não foi possível realizar a consulta do recibo da nfe, " + new NotaFiscalHelper().TrataErroExcecao(ex.Message);
            }

            // The same instance passed in is returned, so callers may use either reference.
            return nfe;
        }

        public XmlDocument GerarXml_4_00(NFe nfe, string url)
        {
            // The request carries only the receipt number from nfe.nRec, plus the environment and
            // version set below.
            var consultaPorRecibo = new Schemas._4_00.consReciNFe_v4_00.TConsReciNFe()
            {
                nRec = nfe.nRec
            };

            string item = string.Format("Item{0}", nfe.Ide_Ambiente);
            // The environment number is mapped to an enum member by name. For example,
            // Ide_Ambiente 2 becomes "Item2". Enum.Parse throws for a value with no such member,
            // and ConsultaReciboNFE catches that.
            consultaPorRecibo.tpAmb = (Schemas._4_00.consReciNFe_v4_00.TAmb)Enum.Parse(typeof(Schemas._4_00.consReciNFe_v4_00.TAmb), item);
            consultaPorRecibo.versao = "4.00";
            XmlDocument xml = Serializacao.Serializar(consultaPorRecibo, "http://www.portalfiscal.inf.br/nfe");

            // A serialization that yields no XML is turned into an exception here, so no empty
            // body reaches the envelope.
            if (xml.InnerXml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return xml;
        }

        /// <summary>
        /// Cria envelope em formato XML, necessário para consulta do recibo da NF-e
        /// </summary>
        /// <param name="xml"></param>
        /// <param name="codUF"></param>
        /// <returns></returns>
        public XmlDocument CriarEnvelopeConsultaRecibo_4_00(XmlDocument xml, string codUF)
        {
            // The template is a string, so Count() counts its characters. Zero means an empty
            // template.
            if (SOAP_Envelopes.SOAP_ConsultaReciboNFe_4_00.Count() == 0)
                throw new Exception("O envelope SOAP da Consulta Recibo NF-e de envio não foi localizado");

            //Obtendo do arquivo XML do SoapEnvelope a ser enviando
            XmlDocument SoapEnvelopeXml = new XmlDocument();
            SoapEnvelopeXml.LoadXml(SOAP_Envelopes.SOAP_ConsultaReciboNFe_4_00);

            //nfeDadosMsg
            if (SoapEnvelopeXml.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                // Only the first nfeDadosMsg element in the template receives the request body.
                XmlNode node = SoapEnvelopeXml.GetElementsByTagName("nfeDadosMsg")[0];
                // This assumes the serialized document starts with its XML declaration. Removing
                // it keeps a declaration out of the middle of the SOAP body. The caller's document
                // is modified in place.
                xml.RemoveChild(xml.FirstChild);
                node.InnerXml = xml.InnerXml; // xml está sem a tag de encodding
            }
            
            // Unlike the 3.10 envelope, this one fills no cUF or versaoDados header values, so
            // codUF does not affect the result.
            return SoapEnvelopeXml;
        }

        public XmlDocument GerarXml(NFe nfe, string url)
        {
            // Same construction as GerarXml_4_00, but with the 3.10 schema classes and version
            // string.
            var consultaPorRecibo = new Schemas.consReciNFe_v3_10.TConsReciNFe()
            {
                nRec = nfe.nRec
            };

            string item = string.Format("Item{0}", nfe.Ide_Ambiente);
            // Same name mapping as the 4.00 path: "Item" plus the environment number, which throws
            // if no member matches.
            consultaPorRecibo.tpAmb = (Schemas.consReciNFe_v3_10.TAmb)Enum.Parse(typeof(Schemas.consReciNFe_v3_10.TAmb), item);
            consultaPorRecibo.versao = "3.10";
            XmlDocument xml = Serializacao.Serializar(consultaPorRecibo, "http://www.portalfiscal.inf.br/nfe");

            if (xml.InnerXml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return xml;

        }

        /// <summary>
        /// Cria envelope em formato XML, necessário para consulta do recibo da NF-e
        /// </summary>
        /// <param name="xml"></param>
        /// <param name="codUF"></param>
        /// <returns></returns>
        public XmlDocument CriarEnvelopeConsultaRecibo(XmlDocument xml, string codUF)
        {
            // An empty 3.10 template stops the request before any XML is loaded.
            if (SOAP_Envelopes.SOAP_ConsultaReciboNFe.Count() == 0)
                throw new Exception("O envelope SOAP da Consulta Recibo NF-e de envio não foi localizado");

            //Obtendo do arquivo XML do SoapEnvelope a ser enviando
            XmlDocument SoapEnvelopeXml = new XmlDocument();
            SoapEnvelopeXml.LoadXml(SOAP_Envelopes.SOAP_ConsultaReciboNFe);

            //cUF
            if (SoapEnvelopeXml.GetElementsByTagName("cUF").Count > 0)
            {
                // cUF in the header is the emitter's state code passed in as a string. It is set
                // only if the template contains that element.
                XmlNode node = SoapEnvelopeXml.GetElementsByTagName("cUF")[0];
                node.InnerText = codUF;
            }

            //versaoDados
            if (SoapEnvelopeXml.GetElementsByTagName("versaoDados").Count > 0)
            {
                XmlNode node = SoapEnvelopeXml.GetElementsByTagName("versaoDados")[0];
                // The header data version is fixed to match the 3.10 body.
                node.InnerText = "3.10";
            }

            //nfeDadosMsg
            if (SoapEnvelopeXml.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode node = SoapEnvelopeXml.GetElementsByTagName("nfeDadosMsg")[0];

                // Same declaration removal as the 4.00 envelope, so the body can be inserted as
                // plain inner XML.
                xml.RemoveChild(xml.FirstChild);

                node.InnerXml = xml.InnerXml; // xml está sem a tag de encodding
            }

            return SoapEnvelopeXml;
        }

        #region Processar Retorno
        /// <summary>
        /// Método que processa o retorno do webService e atualiza a nota.
        /// </summary>
        /// <param name="nfe">Objeto Nfe que será atualizado</param>
        /// <param name="xmlRetorno">String do XML retornado pelo webservice</param>
        private void ProcessarRetorno(NFe nfe, XmlDocument xmlRetorno)
        {
            // GetElementsByTagName searches the whole response, so this takes the first cStat in
            // document order, which is the batch-level one before any protNFe.
            string cStat = string.Empty;
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            string xMotivo = string.Empty;
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            //Situacao da NF-e
            int nfeSituacao = (int)NotaFiscalSituacao.NaoEnviado;

            //Caso o status seja igual a 100, 104 ou 150 então a nota foi autorizada
            if (cStat.Equals("100") || cStat.Equals("104") || cStat.Equals("150"))
            {
                // This batch-level result is final only when the response has no protNFe.
                // Otherwise the protocol block below overrides both cStat and the situation.
                nfeSituacao = (int)NotaFiscalSituacao.Autorizado;
            }

            //protNFE
            string nProt = null;
            // cMsg and xMsg default to empty and nProt to null, so a response without protNFe
            // clears any earlier values on the note.
            string cMsg = string.Empty;
            string xMsg = string.Empty;
            // Loading the first protNFe into its own document scopes the following lookups to that
            // protocol. This keeps them away from same-named batch-level elements.
            XmlDocument xmlProtNFe = new XmlDocument();
            string dhRecbto = null;
            if (xmlRetorno.GetElementsByTagName("protNFe").Count > 0)
            {
                XmlNode xmlNode = xmlRetorno.GetElementsByTagName("protNFe")[0];
                xmlProtNFe.LoadXml(xmlNode.OuterXml);

                //nProt
                if (xmlProtNFe.GetElementsByTagName("nProt").Count > 0)
                    nProt = xmlProtNFe.GetElementsByTagName("nProt")[0].InnerText;

                //dhRecbto
                if (xmlProtNFe.GetElementsByTagName("dhRecbto").Count > 0)
                    dhRecbto = xmlProtNFe.GetElementsByTagName("dhRecbto")[0].InnerText;

                // cStat
                if (xmlProtNFe.GetElementsByTagName("cStat").Count > 0)
                    cStat = xmlProtNFe.GetElementsByTagName("cStat")[0].InnerText;

                // At protocol level only 100 and 150 count as authorized. Any other code,
                // including 104, marks the note as DocumentoInvalido.
                if (cStat.Equals("100") || cStat.Equals("150"))
                {
                    nfeSituacao = (int)NotaFiscalSituacao.Autorizado;
                }
                else
                {
                    //Rejeitado
                    nfeSituacao = (int)NotaFiscalSituacao.DocumentoInvalido;
                }

                //xmlMotivo
                if (xmlProtNFe.GetElementsByTagName("xMotivo").Count > 0)
                {
                    // The protocol's xMotivo replaces the batch-level message only when the
                    // protocol contains one.
                    xMotivo = xmlProtNFe.GetElementsByTagName("xMotivo")[0].InnerText;

                    /* NCM incorreto
                    * 778 = NCM informado não existe na TIPI
                    * 779 = NCM informado está na TIPI como tendo produto não sujeito ao IPI
                    * */
                    if (cStat.Equals("778") || cStat.Equals("779"))
                    {
                        // The reason text has to carry an item reference. Otherwise the service's
                        // own message is kept unchanged.
                        if (xMotivo.Contains("nItem:"))
                        {
                            // This extracts the text between "[nItem:" and the last "]". For "...
                            // [nItem:3]", the start is just past the colon and the length runs to
                            // the bracket, giving "3".
                            string item = xMotivo.Substring(xMotivo.IndexOf("[nItem:") + 7, xMotivo.LastIndexOf("]") - (xMotivo.IndexOf("[nItem:") + 7));
                            // The item number is matched against NumeroSequencialItem to report
                            // the product code. If no item matches, the code is null and the
                            // brackets show empty.
                            string numeroProdutoNCM = nfe.ListaItens.Where(x => x.NumeroSequencialItem == item.Int()).Select(x => x.Prod_Codigo).FirstOrDefault();
                            xMotivo = "NCM informado no produto: [" + numeroProdutoNCM + "] não existe ou foi desativado pela Sefaz. Consulte o responsável fiscal/contábil da sua empresa para definir o NCM correto ou localize o NCM no endereço https://www.sefaz.rs.gov.br/NFE/NFE-WIZARD_NCM-CON.aspx";
                        }
                    }
                    else if (cStat.Equals("806"))
                    {
                        //FEPAM / FETHAB
                        List<int> cstcsosn = new List<int> { 10, 30, 60, 70, 90, 201, 202, 203, 500, 900 };
                        // Collects the codes of every item whose Prod_IcmsCst is in the list
                        // above. Duplicates are kept, and an empty result leaves the brackets
                        // empty.
                        List<string> listaNumeroProdutos = nfe.ListaItens.Where(x => cstcsosn.Contains(x.Prod_IcmsCst)).Select(x => x.Prod_Codigo).ToList();
                        xMotivo += ". Verifique o cadastro do(s) produto(s) [" + string.Join(",", listaNumeroProdutos) + "].";
                    }
                }

                //cMsg
                if (xmlProtNFe.GetElementsByTagName("cMsg").Count > 0)
                    cMsg = xmlProtNFe.GetElementsByTagName("cMsg")[0].InnerText;

                //xMsg
                if (xmlProtNFe.GetElementsByTagName("xMsg").Count > 0)
                    xMsg = xmlProtNFe.GetElementsByTagName("xMsg")[0].InnerText;
            }

            //Atualizando a mensagem de erro
            string motivo = string.Format("{0} - {1}", cStat, xMotivo);

            //Atualiza nota
            nfe.cStat = cStat;
            // Protocolo is overwritten even when null, so a response without nProt erases any
            // earlier protocol.
            nfe.Protocolo = nProt;
            nfe.Situacao = nfeSituacao;
            nfe.Motivo = motivo;
            DateTime dhRecbto_date;
            // A missing or unparsable dhRecbto, including null, falls back to the local current
            // time.
            dhRecbto_date = DateTime.TryParse(dhRecbto, out dhRecbto_date) ? dhRecbto_date : DateTime.Now;
            // The date goes through DateTime.ToString, which is culture-dependent, before the
            // DataHora extension formats it.
            nfe.DataHoraAutorizacao = dhRecbto_date.ToString().DataHora();
            nfe.cMsg = cMsg;
            nfe.xMsg = xMsg;

            // Both conditions are required. A batch-level authorization with no protNFe leaves
            // nProt null, so neither branch runs.
            if (nfeSituacao == (int)NotaFiscalSituacao.Autorizado && !string.IsNullOrEmpty(nProt))
            {
                DistribuicaoNFe distribuicao = new DistribuicaoNFe();
                distribuicao.ProcessarDocumentoParaDistribuicao(nfe);
            }
            //Caso a nota tenha sido rejeitada força a emissão em contingência
            else if (nfeSituacao == (int)NotaFiscalSituacao.DocumentoInvalido)
            {
                // DocumentoInvalido is set only inside the protNFe block, so contingency is forced
                // only when a protocol was returned with a code other than 100 or 150.
                NotaFiscalHelper nfHelper = new NotaFiscalHelper();
                nfHelper.ForcarEmissaoContingencia(nfe);
            }
        }
        #endregion

    }
}
