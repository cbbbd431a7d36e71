/*
 * Builds, signs, wraps in a SOAP envelope and transmits an NF-e authorization request, then writes
 * the outcome back onto the same NFe entity. TransmitirNFe is the entry point. It checks the
 * certificate and uses TransmitirNFe4_00 to choose either GerarNFE_4_00 with CriarEnvelope_4_00 or
 * GerarNFE with CriarEnvelope. It then validates (4.00 only), saves and sends the message, and
 * ProcessarRetorno turns the reply into Motivo, nRec, Situacao and XmlEnvio. GerarXMLEnvio runs
 * only the build and envelope steps. GerarNFE_4_00 stores the derived numeric code, key and check
 * digit on the entity before the CriarTag_ builders read them back, and the public methods turn
 * every exception into Motivo text instead of rethrowing.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00;
using Jalritor.NF_e.UtilNFe;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NF_e
{
    public partial class EnvioNFe
    {
        public bool _enviarSemGtinEmProdutosSemCodigoBarras;

        /// <summary>
        /// Transmitir a NFe
        /// </summary>
        /// <param name="nfe">Objeto carregado com a NFe para transmissão</param>
        /// <param name="certificado">Objeto que representa o certificado digital</param>
        /// <returns>Retorna a mesma NFe com dados agregados</returns>
        public NFe TransmitirNFe(NFe nfe, X509Certificate2 certificado)
        {
            // Every failure below is caught at the end and becomes Motivo text, including the
            // certificate checks and the enum checks raised inside the tag builders. Callers must
            // therefore inspect Motivo rather than expect an exception, and Situacao is only
            // assigned when a reply reaches ProcessarRetorno.
            try
            {
                //verifica se existe certificado na lista
                if (certificado == null)
                {
                    throw new Exception("Certificado digital não está instalado!");
                }

                //verifica a validade do certificado
                if ( ConversorHelper.Date(certificado.NotAfter) < DateTime.Now)
                    throw new Exception(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString() ));

                // define o serviço que será usado de acordo com o UF
                var url = WebServiceURL.DefineURLAutorizacao(nfe);

                //define o arquivo que será salvo
                Patch_Arquivos _patch_Arquivos = new Patch_Arquivos(nfe.Ide_DataHoraEmissao, nfe.Path_Salvar);
                
                // Gerar o arquivo
                XmlDocument xmlNFe;
                // Generation must come before saving because it fills Ide_ChaveAcessoNFe, which
                // SalvarXML uses together with the env_ prefix to name the saved envelope.
                if( ( nfe.TransmitirNFe4_00 ) )
                    xmlNFe = GerarNFE_4_00(nfe, certificado);
                else
                    xmlNFe = GerarNFE(nfe, certificado);
                    
                // Transformar num envelope
                XmlDocument nfeDadosMsg;
                // The envelope must match the layout of the builder above: CriarEnvelope also
                // writes the UF code into a cUF element, while CriarEnvelope_4_00 has no such
                // step.
                if ((nfe.TransmitirNFe4_00))
                    nfeDadosMsg = CriarEnvelope_4_00(xmlNFe, nfe.Ide_CodUFEmitente.ToString());
                else
                    nfeDadosMsg = CriarEnvelope(xmlNFe, nfe.Ide_CodUFEmitente.ToString());

                // Only for emitter UF code 41, an xmlns attribute holding the portal namespace is
                // appended to every NFe element in the envelope. This runs before validation,
                // saving and sending, so all three see the added attribute.
                if (nfe.Ide_CodUFEmitente == 41)
                {
                    XmlNodeList elemList = nfeDadosMsg.GetElementsByTagName("NFe");

                    if (elemList != null)
                    {
                        //adiciona o namespace no Node NFe
                        foreach (XmlNode node in elemList)
                        {
                            XmlAttribute att = nfeDadosMsg.CreateAttribute("xmlns");
                            att.InnerText = "http://www.portalfiscal.inf.br/nfe";
                            node.Attributes.Append(att);
                        }
                    }
                }

                //validar NFE de acordo com o schema da sefaz
                if ((nfe.TransmitirNFe4_00))
                    ValidarXml.ValidarXMLEnvio_4_00(nfeDadosMsg);
                
                //Salvar XML de envio
                var helper = new XmlHelper();

                //save xml envio
                nfe.XmlEnvio = helper.SalvarXML(nfeDadosMsg, nfe.Ide_ChaveAcessoNFe, _patch_Arquivos.NFe_Envio, Tipo_Prefixo_Arquivo_NFE.env_);

                // Transmitir
                var transmissao = new Transmissao();
                // The reply document goes unchanged to ProcessarRetorno. The XmlEnvio value
                // returned by SalvarXML just above is replaced there whenever the envelope has an
                // nfeDadosMsg element.
                var retorno = transmissao.TransmitirNFE(nfeDadosMsg, certificado, url, null, true);

                // Processar retorno
                ProcessarRetorno(nfe, nfeDadosMsg, retorno);
            }
            catch (Exception ex)
            {
                // The exception message passes through TrataErroExcecao before being appended.
                // Situacao keeps whatever value it had before the call.
                nfe.Motivo = "Erro: Não foi possível realizar o envio do xml, " + new NotaFiscalHelper().TrataErroExcecao(ex.Message);
            }

            return nfe;
        }

        /// <summary>
        /// Reads the first cStat, xMotivo and nRec elements found anywhere in the reply, in
        /// document order. A missing element leaves its value as an empty string, so a reply with
        /// none of them yields Motivo " - ", an empty nRec and Situacao Erro.
        /// </summary>
        private void ProcessarRetorno(NFe nfe, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            string cStat = string.Empty,
                xMotivo = string.Empty,
                nRec = string.Empty;

            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            if (xmlRetorno.GetElementsByTagName("nRec").Count > 0)
                nRec = xmlRetorno.GetElementsByTagName("nRec")[0].InnerText;

            // Status 328 replaces the service text with a hint that names the entity's nature of
            // operation. For any other status, Motivo is cStat and xMotivo joined by " - "; for
            // example, cStat "103" with xMotivo "X" gives "103 - X".
            if (cStat.Equals("328"))
            {
                nfe.Motivo = string.Format("{0} - {1}", cStat, "Verifique o cadastro da natureza de operação [" + nfe.Ide_NaturezaOperacao + "]" +
                                                                             ", ajuste o CFOP ou a finalidade da operação na aba fiscal.");
            }
            else nfe.Motivo = string.Format("{0} - {1}", cStat, xMotivo);

            nfe.nRec = nRec;

            // Only 103 counts as Transmitida; every other status, including an empty one, sets
            // Erro. nRec was stored just above regardless of the status.
            if (cStat.Equals("103"))
                nfe.Situacao = (int)Situacao.Transmitida;
            else
                nfe.Situacao = (int)Situacao.Erro;
            
            //acrescenta o xml de envio no proc - histórico de envio
            string xmlEnvioNFeProcessada = null;
            // XmlEnvio is overwritten with only the contents of nfeDadosMsg, without the SOAP
            // wrapping. If the envelope lacks that element, the value saved earlier by
            // TransmitirNFe stays.
            if (xmlEnvio.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                xmlEnvioNFeProcessada = xmlEnvio.GetElementsByTagName("nfeDadosMsg")[0].InnerXml;
                nfe.XmlEnvio = xmlEnvioNFeProcessada;
            }

        }

        /// <summary>
        /// Gerar apenas XML de envio
        /// </summary>
        /// <param name="nfe"></param>
        /// <param name="certificado"></param>
        /// <returns>NFe Objeto com o xml preenchido na Propradade "GerarNFe"</returns>
        public NFe GerarXMLEnvio(NFe nfe, X509Certificate2 certificado)
        {
            // Builds the same envelope as TransmitirNFe but does not send, validate or save it,
            // and does not add the UF 41 namespace attribute. XmlEnvio receives the whole
            // envelope's InnerXml, unlike the nfeDadosMsg-only text that ProcessarRetorno stores.
            // Any exception becomes "Erro: " plus its raw message in Motivo.
            try
            {
                //gerar a nfe 
                XmlDocument xmlNFe;
                if (!nfe.TransmitirNFe4_00)
                {
                    xmlNFe = GerarNFE(nfe, certificado);
                    var nfeDadosMsg = CriarEnvelope(xmlNFe, nfe.Ide_CodUFEmitente.ToString());
                    nfe.XmlEnvio = nfeDadosMsg.InnerXml;
                }
                else 
                {
                    xmlNFe = GerarNFE_4_00(nfe, certificado);
                    var nfeDadosMsg = CriarEnvelope_4_00(xmlNFe, nfe.Ide_CodUFEmitente.ToString());
                    nfe.XmlEnvio = nfeDadosMsg.InnerXml;
                }
            }
            catch (Exception ex)
            {
                nfe.Motivo = "Erro: " + ex.Message;
            }

            return nfe;
        }

        /// <summary>
        /// Loads the older-layout SOAP request template, writes the UF code into its cUF element
        /// when one exists, and moves the NFe markup into nfeDadosMsg. The template check counts
        /// its characters, so an empty template throws before LoadXml is reached.
        /// </summary>
        private XmlDocument CriarEnvelope(XmlDocument xmlNFe, string codUF)
        {
            if (SOAP_Envelopes.SOAP_Request_NfeRecepcao2_v3_10.Count() == 0) throw new Exception("O envelope SOAP da NF-e de envio não foi localizado");

            var soapEnvelopeDocNFeRecepcao = new XmlDocument();
            soapEnvelopeDocNFeRecepcao.LoadXml(SOAP_Envelopes.SOAP_Request_NfeRecepcao2_v3_10);

            if (soapEnvelopeDocNFeRecepcao.GetElementsByTagName("cUF").Count > 0)
            {
                var cufElement = soapEnvelopeDocNFeRecepcao.GetElementsByTagName("cUF")[0];
                cufElement.InnerText = codUF;
            }

            if (soapEnvelopeDocNFeRecepcao.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                var nfeDadosMsgElement = soapEnvelopeDocNFeRecepcao.GetElementsByTagName("nfeDadosMsg")[0];
                // The first child of xmlNFe is removed in place, which changes the caller's
                // document. Whatever sat first, such as an XML declaration, therefore stays out of
                // nfeDadosMsg, and only the remaining markup is copied in as text.
                xmlNFe.RemoveChild(xmlNFe.FirstChild);
                nfeDadosMsgElement.InnerXml = xmlNFe.InnerXml;
            }

            return soapEnvelopeDocNFeRecepcao;
        }

        /// <summary>
        /// Builds a version 4.00 enviNFe batch that holds a single NFe and fills each infNFe group
        /// through the CriarTag_ builders. It then serializes the batch in the portal namespace,
        /// runs AjustarXML and signs the infNFe element with the certificate. Derived values are
        /// written back onto entNfe so that later builders and TransmitirNFe can read them.
        /// </summary>
        private XmlDocument GerarNFE_4_00(NFe entNfe, X509Certificate2 certificado)
        {
            TEnviNFe enviNFe = new TEnviNFe();
            enviNFe.idLote = entNfe.nrLote;
            enviNFe.versao = "4.00";

            TNFe nfe = new TNFe();
            enviNFe.NFe = new TNFe[]{nfe};

            TNFeInfNFe infNFe = new TNFeInfNFe();
            nfe.infNFe = infNFe;

            //Número da NFe
            string numeroNF = entNfe.Ide_NumeroNF.ToString().PadLeft(2, '0');
            // The numeric code is the emission date as ddMMyy followed by the last two digits of
            // the invoice number: number 7 is padded to "07", and number 1234 contributes "34". If
            // the integer form drops the leading zero of a day below 10, the PadLeft(8, '0') in
            // the key and in cNF puts it back.
            numeroNF = numeroNF.Substring(numeroNF.Length - 2);

            entNfe.Ide_CodNumericoChaveAcesso = ConversorHelper.Int(string.Format("{0}{1}", entNfe.Ide_DataHoraEmissao.ToString("ddMMyy"), numeroNF));

            //pega o CNPJ ou CPF
            var cnpjEmitente = ConversorHelper.SomenteNumeros(entNfe.Emit_CNPJ);
            var cpfEmitente = ConversorHelper.SomenteNumeros(entNfe.Emit_CPF);
            var cnpjCpfEmitente = string.Empty;
            // A CNPJ wins whenever any digits remain after stripping; otherwise the CPF is used.
            // Either is left-padded to 14 digits, so an 11-digit CPF gains three leading zeros.
            cnpjCpfEmitente = cnpjEmitente.Length > 0 ? cnpjEmitente.PadLeft(14, '0') : cpfEmitente.PadLeft(14, '0');

            // Fields are concatenated at fixed widths: UF code, yyMM, 14-digit CNPJ/CPF, 2-digit
            // model, 3-digit series, 9-digit number, emission type and 8-digit numeric code. That
            // makes 43 characters when every value fits, with a two-digit UF and a one-digit type.
            // PadLeft never truncates, so a longer value lengthens the key.
            var chave = string.Format("{0}{1}{2}{3}{4}{5}{6}{7}",
                entNfe.Ide_CodUFEmitente,
                entNfe.Ide_DataHoraEmissao.ToString("yyMM"),
                cnpjCpfEmitente,
                entNfe.Ide_ModeloDocumento.PadLeft(2, '0'),
                entNfe.Ide_Serie.ToString().PadLeft(3, '0'),
                entNfe.Ide_NumeroNF.ToString().PadLeft(9, '0'),
                entNfe.Ide_TipoEmissao.ToString(),
                entNfe.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0')
                );

            // GerarChaveCompleta returns the completed key built from these digits and hands back
            // the check digit through the out parameter. The result, prefixed with "NFe", becomes
            // the infNFe Id.
            int digitoVerificador;
            //gera a chave de acesso
            var chaveNFe = NotaFiscalHelper.GerarChaveCompleta(chave, out digitoVerificador);

            infNFe.Id = string.Format("NFe{0}", chaveNFe);
            infNFe.versao = "4.00";

            //guarda a chave de acesso e o dígito verificador no objeto (pode ser salva no banco de dados para posterior cancelamento)
            entNfe.Ide_DigitoVerificador = digitoVerificador;
            // Both values must be set before the ide tag is built, because
            // CriarTag_TNFeInfNFeIde_4_00 copies Ide_DigitoVerificador into cDV. The ide tag must
            // in turn precede emit, dest and infIntermed, which take its tpAmb and indIntermed.
            entNfe.Ide_ChaveAcessoNFe = chaveNFe;

            //Preencher as informações da tag infNFe
            //ide
            infNFe.ide = CriarTag_TNFeInfNFeIde_4_00(entNfe, chaveNFe);

            //emitente
            infNFe.emit = CriarTag_TNFeInfNFeEmit_4_00(entNfe, infNFe.ide.tpAmb);

            //destinatario
            infNFe.dest = CriarTag_TNFeInfNFeDest_4_00(entNfe, infNFe.ide.tpAmb);

            //Retirada
            infNFe.retirada = CriarTag_TLocal_Retirada_4_00(entNfe);

            //Entrega
            infNFe.entrega = CriarTag_TLocal_Entrega_4_00(entNfe);

            //Autorizar outro XML
            infNFe.autXML = CriarTag_TNFeInfNFeAutXML_4_00(entNfe);

            //Detalhes do Produto
            infNFe.det = CriarTag_TNFeInfNFeDet_4_00(entNfe);

            //Total
            infNFe.total = CriarTag_TNFeInfNFeTotal_4_00(entNfe);

            //Transporte
            infNFe.transp = CriarTag_TNFeInfNFeTransp_4_00(entNfe);

            //Cobr Fatura & Duplicatas
            if (entNfe.ListaDuplicatas.Count > 0) infNFe.cobr = CriarTag_TNFeInfNFeCobr_4_00(entNfe);

            //Informações de Pagamento
            infNFe.pag = CriarTag_TNFeInfNFePag_4_00(entNfe);

            //Informações do Intermediador
            infNFe.infIntermed = CriarTag_TNFeInfNFeInfIntermed_4_00(entNfe, infNFe.ide.indIntermed);

            //Informações Adicionais da Fiscalização
            infNFe.infAdic = CriarTag_TNFeInfNFeInfAdic_4_00(entNfe);

            //Comércio Exterior
            infNFe.exporta = CriarTag_TNFeInfNFeExporta_4_00(entNfe);

            //Responsável Técnico pelo Sistema de emissão de NF-e
            infNFe.infRespTec = CriarTag_TinfRespTec_4_00(entNfe);

            //chama método para alimentar objeto xml
            var xmlDocNFe = Serializacao.Serializar<TEnviNFe>(enviNFe, "http://www.portalfiscal.inf.br/nfe");

            // AjustarXML runs on the serialized document before signing, so any change it makes
            // inside infNFe is covered by the signature.
            new XmlHelper().AjustarXML(entNfe, xmlDocNFe);

            // The signature is computed over the infNFe element and appended as the last child of
            // the first NFe element. When no NFe element exists, the indexer yields null and the
            // signature is not attached.
            var signNFe = AssinarXML.AssinarXmlNfe(xmlDocNFe, "infNFe", certificado);
            

            var elem = xmlDocNFe.GetElementsByTagName("NFe")[0];
            if (elem != null) elem.AppendChild(signNFe);


            var xmlTemp = xmlDocNFe.InnerXml;

            // An empty serialization is raised as an exception, which the public callers turn into
            // Motivo.
            if (xmlTemp == string.Empty) throw new Exception("Não foi possível gerar o xml");

            return xmlDocNFe;
        }
        
        /// <summary>
        /// Works like CriarEnvelope but uses the 4.00 template and never touches a cUF element. It
        /// also removes the first child of xmlNFe in place before copying the rest into
        /// nfeDadosMsg.
        /// </summary>
        private XmlDocument CriarEnvelope_4_00(XmlDocument xmlNFe, string codUF)
        {
            if (SOAP_Envelopes.SOAP_Request_NfeRecepcao_v4_00.Count() == 0) throw new Exception("O envelope SOAP da NF-e de envio não foi localizado");

            var soapEnvelopeDocNFeRecepcao = new XmlDocument();
            soapEnvelopeDocNFeRecepcao.LoadXml(SOAP_Envelopes.SOAP_Request_NfeRecepcao_v4_00);

            if (soapEnvelopeDocNFeRecepcao.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                var nfeDadosMsgElement = soapEnvelopeDocNFeRecepcao.GetElementsByTagName("nfeDadosMsg")[0];
                xmlNFe.RemoveChild(xmlNFe.FirstChild);
                nfeDadosMsgElement.InnerXml = xmlNFe.InnerXml;
            }

            return soapEnvelopeDocNFeRecepcao;
        }

        /// <summary>
        /// Returns an intermediary group only when the indicator taken from ide is Item1, copying
        /// the CNPJ and registration id exactly as given; any other indicator returns null.
        /// </summary>
        private TNFeInfNFeInfIntermed CriarTag_TNFeInfNFeInfIntermed_4_00(NFe entNfe, TNFeInfNFeIdeIndIntermed IndicadorIntermediario)
        {
            TNFeInfNFeInfIntermed tInfIntermed = null;

            if(IndicadorIntermediario == TNFeInfNFeIdeIndIntermed.Item1)
            {
                tInfIntermed = new TNFeInfNFeInfIntermed();

                tInfIntermed.CNPJ = entNfe.Intermediador_CNPJ;
                tInfIntermed.idCadIntTran = entNfe.Intermediador_IdentificacaoCadastro;
            }

            return tInfIntermed;
        }
        /// <summary>
        /// Each coded field follows one pattern: the entity value becomes an enum member name, such
        /// as "Item41" for UF 41, which is checked with Enum.IsDefined and then parsed. An unknown
        /// code therefore throws a field-specific message instead of a parse error. This builder
        /// also truncates Ide_NaturezaOperacao to 60 characters on the entity itself, and the
        /// caller keeps that change.
        /// </summary>
        private TNFeInfNFeIde CriarTag_TNFeInfNFeIde_4_00(NFe entNfe, string chave)
        {
            TNFeInfNFeIde tDetAvulsa = new TNFeInfNFeIde();

            //cUF
            string strCUF = string.Format("Item{0}", entNfe.Ide_CodUFEmitente);
            if (!Enum.IsDefined(typeof(TCodUfIBGE), strCUF)) throw new Exception("UF do emitente inválido!");
            tDetAvulsa.cUF = (TCodUfIBGE)Enum.Parse(typeof(TCodUfIBGE), strCUF);

            //cNF
            tDetAvulsa.cNF = entNfe.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0');

            //natOp
            if (entNfe.Ide_NaturezaOperacao.Length > 60) entNfe.Ide_NaturezaOperacao = entNfe.Ide_NaturezaOperacao.Substring(0, 60);
            tDetAvulsa.natOp = entNfe.Ide_NaturezaOperacao;

            //mod
            var strMod = string.Format("Item{0}" , entNfe.Ide_ModeloDocumento);
            if (!Enum.IsDefined(typeof(TMod), strMod)) throw new Exception("Modelo do Documento inválido!");
            tDetAvulsa.mod = (TMod)Enum.Parse(typeof(TMod), strMod);

            //serie
            tDetAvulsa.serie = entNfe.Ide_Serie.ToString();

            //nNF
            tDetAvulsa.nNF = entNfe.Ide_NumeroNF.ToString();

            //dhEmi
            var dataHoraEmissao2 = entNfe.Ide_DataHoraEmissao;
            // dhEmi shifts the emission time by FusoHorarioHorasVariacao hours, then appends "-"
            // and FusoHorario with every hyphen removed. So "-03:00" and "03:00" both give an
            // offset of -03:00; for example, 10:00 with a variation of 1 becomes
            // "...T11:00:00-03:00".
            if (entNfe.FusoHorarioHorasVariacao != 0) dataHoraEmissao2 = dataHoraEmissao2.AddHours(entNfe.FusoHorarioHorasVariacao);
            tDetAvulsa.dhEmi = string.Format("{0}-{1}", dataHoraEmissao2.ToString("yyyy-MM-ddTHH:mm:ss"), entNfe.FusoHorario.Replace("-", string.Empty));

            //tpNF
            string strtpNF = string.Format("Item{0}", entNfe.Ide_TipoOperacao);
            if (!Enum.IsDefined(typeof(TNFeInfNFeIdeTpNF), strtpNF)) throw new Exception("Tipo da Operação inválido!");
            tDetAvulsa.tpNF = (TNFeInfNFeIdeTpNF)Enum.Parse(typeof(TNFeInfNFeIdeTpNF), strtpNF);

            //cMunFG
            tDetAvulsa.cDV = entNfe.Ide_DigitoVerificador.ToString();
            tDetAvulsa.cMunFG = entNfe.Ide_CodMunicipioGerador.ToString();

            //finNFe
            string strfinNFE = string.Format("Item{0}", entNfe.Ide_FinalidadeNFe);
            if (!Enum.IsDefined(typeof(TFinNFe), strfinNFE)) throw new Exception("Finalidade da NF inválida!");
            tDetAvulsa.finNFe = (TFinNFe)Enum.Parse(typeof(TFinNFe), strfinNFE);

            //indFinal
            var strIndFinal = string.Format("Item{0}", entNfe.Ide_Final);
            if (!Enum.IsDefined(typeof(TNFeInfNFeIdeIndFinal), strIndFinal)) throw new Exception("Indicador de Consumidor Final inválido!");
            tDetAvulsa.indFinal = (TNFeInfNFeIdeIndFinal)Enum.Parse(typeof(TNFeInfNFeIdeIndFinal), strIndFinal);

            //indPres
            var strIndPres = string.Format("Item{0}", entNfe.Ide_Presencial.ToString());
            if (!Enum.IsDefined(typeof(TNFeInfNFeIdeIndPres), strIndPres)) throw new Exception("Indicador de Presença inválido!");
            tDetAvulsa.indPres = (TNFeInfNFeIdeIndPres)Enum.Parse(typeof(TNFeInfNFeIdeIndPres), strIndPres);

            //indIntermed
            //IndicadorIntermediario
            var strInd = string.Format("Item{0}", entNfe.Ide_IndicadorIntermediador.ToString());
            // The indicator is validated even in the branches below that end up not sending it.
            if (!Enum.IsDefined(typeof(TNFeInfNFeIdeIndIntermed), strInd)) throw new Exception("Indicador do Intermediario inválido!");

            // Presence Item1 sends the indicator only when it is also Item1 and otherwise marks it
            // unspecified, so the serializer omits it. Presence Item2, Item3, Item4 and Item9
            // always send the parsed indicator, and any other presence value leaves it
            // unspecified. For example, presence 1 with indicator 0 omits the field, while
            // presence 2 with indicator 0 sends it.
            switch (tDetAvulsa.indPres)
            {
                case TNFeInfNFeIdeIndPres.Item1:
                    if (strInd.Equals("Item1"))
                    {
                        tDetAvulsa.indIntermed = (TNFeInfNFeIdeIndIntermed)Enum.Parse(typeof(TNFeInfNFeIdeIndIntermed), strInd);
                        tDetAvulsa.indIntermedSpecified = true;
                    }
                    else tDetAvulsa.indIntermedSpecified = false;

                    break;

                case TNFeInfNFeIdeIndPres.Item2:
                case TNFeInfNFeIdeIndPres.Item3:
                case TNFeInfNFeIdeIndPres.Item4:
                case TNFeInfNFeIdeIndPres.Item9:
                    tDetAvulsa.indIntermed = (TNFeInfNFeIdeIndIntermed)Enum.Parse(typeof(TNFeInfNFeIdeIndIntermed), strInd); ;
                    tDetAvulsa.indIntermedSpecified = true;
                    break;

                default:
                    tDetAvulsa.indIntermedSpecified = false;
                    break;
            }

            //dhSaiEnt  -----------------------------------
            string strDate;
            // A date on the 1900, 1, 1 sentinel day (any time) or DateTime.MinValue means there is
            // no exit/entry time, so dhSaiEnt stays unset. Otherwise it gets the same hour shift
            // and offset suffix as dhEmi.
            if (entNfe.Ide_DataHoraSaidaEntrada.Date != new DateTime(1900, 1, 1) && entNfe.Ide_DataHoraSaidaEntrada != DateTime.MinValue)
            {
                var dataHoraEntradaSaida = entNfe.Ide_DataHoraSaidaEntrada;
                if (entNfe.FusoHorarioHorasVariacao != 0) dataHoraEntradaSaida = dataHoraEntradaSaida.AddHours(entNfe.FusoHorarioHorasVariacao);
                tDetAvulsa.dhSaiEnt = string.Format("{0}-{1}", dataHoraEntradaSaida.ToString("yyyy-MM-ddTHH:mm:ss"), entNfe.FusoHorario.Replace("-", string.Empty));
            }

            //idDest
            strDate = string.Format("Item{0}", entNfe.Ide_IdentLocalDestino);
            // From here on, strDate holds only the enum member name for each remaining coded
            // field.
            if (!Enum.IsDefined(typeof(TNFeInfNFeIdeIdDest), strDate)) throw new Exception("Identificador de local de destino inválido!");
            tDetAvulsa.idDest = (TNFeInfNFeIdeIdDest)Enum.Parse(typeof(TNFeInfNFeIdeIdDest), strDate);

            // procEmi
            strDate = string.Format("Item{0}", entNfe.Ide_ProcessoNFe);
            if (!Enum.IsDefined(typeof(TProcEmi), strDate)) throw new Exception("Processo de emissão da NFe inválido!");
            tDetAvulsa.procEmi = (TProcEmi)Enum.Parse(typeof(TProcEmi), strDate);

            //tpAmb
            strDate = string.Format("Item{0}", entNfe.Ide_Ambiente);
            if (!Enum.IsDefined(typeof(TAmb), strDate)) throw new Exception("Tipo do Ambiente inválido!");
            tDetAvulsa.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), strDate);

            //tpEmis
            strDate = string.Format("Item{0}", entNfe.Ide_TipoEmissao);
            if (!Enum.IsDefined(typeof(TNFeInfNFeIdeTpEmis), strDate)) throw new Exception("Tipo da Emissão da NFe inválido!");
            tDetAvulsa.tpEmis = (TNFeInfNFeIdeTpEmis)Enum.Parse(typeof(TNFeInfNFeIdeTpEmis), strDate);

            //tpImp
            strDate = string.Format("Item{0}", entNfe.Ide_TipoImpressao);
            if (!Enum.IsDefined(typeof(TNFeInfNFeIdeTpImp), strDate)) throw new Exception("Tipo da Impressão inválido!");
            tDetAvulsa.tpImp = (TNFeInfNFeIdeTpImp)Enum.Parse(typeof(TNFeInfNFeIdeTpImp), strDate);

            //verProc
            tDetAvulsa.verProc = entNfe.Ide_VersaoProcesso.ToString().Trim();

            //Tags dhCont e xJust deverão ser informadas quando a Tag tpEmis for diferente de '1' - Emissão normal (não em contingência);
            if (tDetAvulsa.tpEmis != TNFeInfNFeIdeTpEmis.Item1)
            {
                // The contingency time gets the same hour shift and offset suffix as dhEmi.
                // Ide_DataHoraEntradaContig and Ide_JustificativaContig are copied without further
                // checks.
                var dataHoraEntradaContig = entNfe.Ide_DataHoraEntradaContig;
                if (entNfe.FusoHorarioHorasVariacao != 0) dataHoraEntradaContig = dataHoraEntradaContig.AddHours(entNfe.FusoHorarioHorasVariacao);
                tDetAvulsa.dhCont = string.Format("{0}-{1}", dataHoraEntradaContig.ToString("yyyy-MM-ddTHH:mm:ss"), entNfe.FusoHorario.Replace("-", string.Empty));
                tDetAvulsa.xJust = entNfe.Ide_JustificativaContig;
            }

            // Referenced documents are attached last; this value is null when ListaReferenciada is
            // empty.
            tDetAvulsa.NFref = CriarTag_TNFeInfNFeRef_4_00(entNfe);
            return tDetAvulsa;
        }

        /// <summary>
        /// Maps each referenced document, in list order, to one NFref entry whose ItemElementName
        /// selects the element and whose Item holds its content. NF, ECF and NFP get nested groups
        /// from their own builders, while CTe and NFe place the access key string directly. An
        /// empty list returns null instead of an empty array.
        /// </summary>
        private TNFeInfNFeIdeNFref[] CriarTag_TNFeInfNFeRef_4_00(NFe entNfe)
        {
            if (!(entNfe.ListaReferenciada.Count > 0)) return null;

            var nfrefListatag = new List<TNFeInfNFeIdeNFref>();

            foreach (NFeReferenciada entdet in entNfe.ListaReferenciada)
            {
                var tAVulsa = new TNFeInfNFeIdeNFref();
                //refNF
                //refECF
                //refCTe
                //refNFP
                //refNFe

                switch (entdet.TReferenciada)
                {
                    case NFeReferenciada.TipoReferenciada.NF:
                        tAVulsa.ItemElementName = ItemChoiceType1.refNF;
                        tAVulsa.Item = CriarTag_TNFeInfNFeIdeNFrefRefNF_4_00(entdet);
                        break;

                    case NFeReferenciada.TipoReferenciada.ECF:
                        tAVulsa.ItemElementName = ItemChoiceType1.refECF;
                        tAVulsa.Item = CriarTag_TNFeInfNFeIdeNFrefRefECF_4_00(entdet);
                        break;

                    case NFeReferenciada.TipoReferenciada.CTe:
                        tAVulsa.ItemElementName = ItemChoiceType1.refCTe;
                        tAVulsa.Item = entdet.Ref_CTe_ChaveAcesso;
                        break;

                    case NFeReferenciada.TipoReferenciada.NFP:
                        tAVulsa.ItemElementName = ItemChoiceType1.refNFP;
                        // The NFP builder returns null when both CPF and CNPJ are zero, and that
                        // null then becomes the entry's Item.
                        tAVulsa.Item = this.CriarTag_TNFeInfNFeIdeNFrefRefNFP_4_00(entdet);
                        break;

                    case NFeReferenciada.TipoReferenciada.NFe:
                        tAVulsa.ItemElementName = ItemChoiceType1.refNFe;
                        tAVulsa.Item = entdet.Ref_NFe_ChaveAcesso;
                        break;
                }

                nfrefListatag.Add(tAVulsa);
            }

            return nfrefListatag.ToArray();
        }
        

        /// <param name="referenciada"></param>
        /// <returns>TNFeInfNFeIdeNFrefRefNFP</returns>
        private TNFeInfNFeIdeNFrefRefNFP CriarTag_TNFeInfNFeIdeNFrefRefNFP_4_00(NFeReferenciada referenciada)
        {
            // Fills the refNFP group: AAMM, IE and the number are copied as given, UF and model
            // pass the Item-name enum check, and the series is converted with ConversorHelper.Int
            // and back to text.
            TNFeInfNFeIdeNFrefRefNFP tNFeInfNFeIdeNFRefRefNFP = new TNFeInfNFeIdeNFrefRefNFP();
            tNFeInfNFeIdeNFRefRefNFP.AAMM = referenciada.Ref_NFP_AnoMes;

            //cUF - Informe o Código do Estado do emitente do Documento Fiscal
            var strUF = string.Format("Item{0}", referenciada.Ref_NFP_CodUF);
            if (!Enum.IsDefined(typeof(TCodUfIBGE), strUF)) throw new Exception("UF da NFP inválido!");
            tNFeInfNFeIdeNFRefRefNFP.cUF = (TCodUfIBGE)Enum.Parse(typeof(TCodUfIBGE), strUF);

            tNFeInfNFeIdeNFRefRefNFP.IE = referenciada.Ref_NFP_IE;

            //mod
            var strMod = string.Format("Item{0}", referenciada.Ref_NFP_Modelo);
            if (!Enum.IsDefined(typeof(TNFeInfNFeIdeNFrefRefNFPMod), strMod)) throw new Exception("Modelo da NFP referenciada inválido!");
            tNFeInfNFeIdeNFRefRefNFP.mod = (TNFeInfNFeIdeNFrefRefNFPMod)Enum.Parse(typeof(TNFeInfNFeIdeNFrefRefNFPMod), strMod);
            tNFeInfNFeIdeNFRefRefNFP.nNF = referenciada.Ref_NFP_NumeroNF;
            tNFeInfNFeIdeNFRefRefNFP.serie = ConversorHelper.Int(referenciada.Ref_NFP_Serie).ToString();

            // An empty CPF or CNPJ counts as 0. Any other text goes through Convert.ToDecimal,
            // which throws on anything that is not a number, so a formatted value containing
            // slashes fails here.
            decimal cpf = referenciada.Ref_NFP_CPF == "" ? 0 : Convert.ToDecimal(referenciada.Ref_NFP_CPF);
            decimal cnpj = referenciada.Ref_NFP_CNPJ == "" ? 0 : Convert.ToDecimal(referenciada.Ref_NFP_CNPJ);

            // With neither document number, the whole group is dropped by returning null, even
            // though the other fields were already filled.
            if (cnpj == 0 && cpf == 0) return null;

            // A CNPJ takes priority when both are present. The padded value is the original text,
            // not the decimal: a CNPJ is padded to 14 digits and a CPF to 11, so CPF "123" becomes
            // "00000000123".
            bool cnpjPreenchido = cnpj > 0;

            if (cnpjPreenchido)
            {
                tNFeInfNFeIdeNFRefRefNFP.ItemElementName = ItemChoiceType.CNPJ;
                tNFeInfNFeIdeNFRefRefNFP.Item = referenciada.Ref_NFP_CNPJ.ToString().PadLeft(14, '0');
            }
            else if (cpf > 0)
            {
                tNFeInfNFeIdeNFRefRefNFP.ItemElementName = ItemChoiceType.CPF;
                tNFeInfNFeIdeNFRefRefNFP.Item = referenciada.Ref_NFP_CPF.PadLeft(11, '0');
            }

            return tNFeInfNFeIdeNFRefRefNFP;
        }
    }
}
