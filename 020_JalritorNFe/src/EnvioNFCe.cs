/*
 * Builds, signs and transmits NFC-e documents (model 65 in the schema's terms) for layout 4.00,
 * and also offers a path for an older layout. TransmitirNFCe checks the certificate and chooses
 * the layout. It then builds the signed XML through GerarNFCe_4_00 or GerarNFCe, wraps it in an
 * envelope, optionally validates and saves it, sends it, and hands the reply to ProcessarRetorno.
 * When the send fails, the note is marked for offline contingency and the XML is rebuilt so the
 * access key reflects the new emission type. GerarNFCe_4_00 fills the schema objects through the
 * CriarTag_* builders, serializes and signs them, then round-trips the XML to attach the QR-code
 * block. TransmitirNFCeContigencia later resends the XML file stored for a note.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.ImpressaoNFCe;
using Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00;
using Jalritor.NF_e.UtilNFe;
using Jalritor.Util;
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NF_e
{
    public partial class EnvioNFCe
    {
        public bool _enviarSemGtinEmProdutosSemCodigoBarras;

        /// <summary>
        /// Resends an already generated note by loading the XML found at nfce.XmlEnvio, which must
        /// exist as a file. Nothing is regenerated or re-signed here. Any failure, including a
        /// missing file, is reported only through nfce.Motivo and never thrown to the caller.
        /// </summary>
        public void TransmitirNFCeContigencia(Jalritor.NF_e.Entidade.NFe nfce, X509Certificate2 certificado)
        {

            try
            {
                string url = WebServiceURL.DefineURLAutorizacao(nfce);

                XmlDocument xmlRetEnvioNFCe;
                XmlDocument xmlEnvioNFCe = new XmlDocument();

                if (!System.IO.File.Exists(nfce.XmlEnvio))
                    throw new Exception("Não foi possivel carregar o XML de Envio");

                xmlEnvioNFCe.Load(nfce.XmlEnvio);

                xmlRetEnvioNFCe = new Transmissao().TransmitirNFE(xmlEnvioNFCe, certificado, url, null, nfce.TransmitirNFe4_00);

                // ProcessarRetorno is shared with TransmitirNFCe and interprets the server reply
                // into the note.
                ProcessarRetorno(nfce, xmlRetEnvioNFCe);
            }
            catch (Exception ex)
            {
                nfce.Motivo = "Erro:" + ex.Message;
            }
        }


        /// <summary>
        /// Returns the same NFe instance it receives, with results or errors written into it.
        /// Errors never propagate: the outer catch turns them into Motivo, including Enum.Parse
        /// failures raised by the tag builders when a code has no matching Item member.
        /// </summary>
        public NFe TransmitirNFCe(NFe nfce, X509Certificate2 certificado, bool salvarAquivosXML = true)
        {
            try
            {
                if (certificado == null)
                {
                    throw new Exception("Certificado digital não está instalado!");
                }

                // Only the date part of NotAfter is compared with the current moment, so a
                // certificate expiring today is rejected once the day has started.
                if (ConversorHelper.Date(certificado.NotAfter) < DateTime.Now)
                {
                    throw new Exception(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));
                }

                string url = WebServiceURL.DefineURLAutorizacao(nfce);

                XmlDocument xmlEnvioNFCe;
                XmlDocument xmlEsqueletoNFCe;

                // The flag selects both the generator and the matching envelope builder, and the
                // same pairing is repeated in the contingency branch below.
                if (nfce.TransmitirNFe4_00 == false)
                {
                    xmlEnvioNFCe = GerarNFCe(nfce, certificado);
                    xmlEsqueletoNFCe = CriarEnvelope(xmlEnvioNFCe, nfce.Ide_CodUFEmitente.ToString());
                }
                else
                {
                    xmlEnvioNFCe = GerarNFCe_4_00(nfce, certificado);
                    xmlEsqueletoNFCe = CriarEnvelope_4_00(xmlEnvioNFCe, nfce.Ide_CodUFEmitente.ToString());
                }

                // Only for emitter UF code 41, every NFe element in the envelope gets an explicit
                // xmlns attribute. This is appended after serialization, so it exists in this
                // XmlDocument only.
                if (nfce.Ide_CodUFEmitente == 41)
                {
                    //adiciona atributo em tag no XML
                    XmlNodeList elemList = xmlEsqueletoNFCe.GetElementsByTagName("NFe");
                    if (elemList != null)
                    {
                        foreach (XmlNode item in elemList)
                        {
                            XmlAttribute idAttrib = xmlEsqueletoNFCe.CreateAttribute("xmlns");
                            idAttrib.InnerText = "http://www.portalfiscal.inf.br/nfe";
                            item.Attributes.Append(idAttrib);
                        }
                    }
                }

                // Schema validation runs only for layout 4.00; a validation exception skips
                // transmission and lands in the outer catch.
                if (nfce.TransmitirNFe4_00)
                    ValidarXml.ValidarXMLEnvio_4_00(xmlEsqueletoNFCe);

                XmlHelper xmlHelper = new XmlHelper();

                // When saving, XmlEnvio receives whatever SalvarXML returns for the file written
                // under the emission-date folder; otherwise it holds the raw XML text.
                // TransmitirNFCeContigencia later treats XmlEnvio as a file path.
                if (salvarAquivosXML)
                {
                    Patch_Arquivos patch_Arquivos = new Patch_Arquivos(nfce.Ide_DataHoraEmissao, nfce.Path_Salvar);
                    nfce.XmlEnvio = xmlHelper.SalvarXML(xmlEsqueletoNFCe, nfce.Ide_ChaveAcessoNFe, patch_Arquivos.NFCe_Envio, Tipo_Prefixo_Arquivo_NFE.env_);
                }
                else
                {
                    nfce.XmlEnvio = xmlEsqueletoNFCe.InnerXml;
                }

                XmlDocument xmlEnvNFCe = null;

                try
                {
                    // A stored contingency type of 2 forces the failure branch without contacting
                    // the server, so the note goes straight to offline handling.
                    if (nfce.TipoEmissaoContingenciaNFCe == 2)
                        throw new Exception("Falha de comunicacao com o servidor da SEFAZ");

                    Transmissao transmissao = new Transmissao();
                    xmlEnvNFCe = new Transmissao().TransmitirNFE(xmlEsqueletoNFCe, certificado, url, null, nfce.TransmitirNFe4_00);
                }
                catch (Exception ex)
                {
                    // For emitters outside SP the note is switched to emission type 9 with
                    // situation 4, with the contingency entry time set to now and a fixed
                    // justification. SP emitters keep their emission type and only get the error
                    // message.
                    if (!nfce.Emit_SiglaUF.Equals("SP"))
                    {
                        nfce.Ide_TipoEmissao = 9; //CONTIGENCIA OFFLINE
                        nfce.Situacao = 4;
                        nfce.Ide_DataHoraEntradaContig = DateTime.Now;
                        nfce.Ide_JustificativaContig = "Falha de comunicacao com o servidor da SEFAZ";
                    }

                    nfce.Motivo = "Erro: " + ex.Message;

                    // The XML must be rebuilt because the emission type is part of the access key
                    // and the ide block. The rebuild also fills dhCont and xJust from the fields
                    // just set, and produces a new signature.
                    if (nfce.TransmitirNFe4_00 == false)
                    {
                        xmlEnvioNFCe = GerarNFCe(nfce, certificado);
                        xmlEsqueletoNFCe = CriarEnvelope(xmlEnvioNFCe, nfce.Ide_CodUFEmitente.ToString());
                    }
                    else
                    {
                        xmlEnvioNFCe = GerarNFCe_4_00(nfce, certificado);
                        xmlEsqueletoNFCe = CriarEnvelope_4_00(xmlEnvioNFCe, nfce.Ide_CodUFEmitente.ToString());
                    }

                    nfce.XmlEnvio = xmlEsqueletoNFCe.InnerXml;
                    // Returning here skips ProcessarRetorno. The rebuilt XML is kept only as text
                    // in XmlEnvio and is not saved to disk on this path.
                    return nfce;
                }

                ProcessarRetorno(nfce, xmlEnvNFCe);
            }
            catch (Exception ex)
            {
                nfce.Motivo = "Erro: Não foi possível realizar o envio do xml, " + new NotaFiscalHelper().TrataErroExcecao(ex.Message);
            }
            return nfce;
        }

        public XmlDocument GerarNFCe_4_00(NFe nfce, X509Certificate2 certificado)
        {
            TEnviNFe VEnvioNFCe = new TEnviNFe();

            // The batch always carries exactly one NFe, with a fixed batch id of "0".
            VEnvioNFCe.idLote = "0";
            VEnvioNFCe.indSinc = TEnviNFeIndSinc.Item1;
            VEnvioNFCe.versao = "4.00";

            TNFe xNFe = new TNFe();
            VEnvioNFCe.NFe = new TNFe[1];
            VEnvioNFCe.NFe[0] = xNFe;

            TNFeInfNFe xInfNFe = new TNFeInfNFe();
            xNFe.infNFe = xInfNFe;
            // cNF is the last two digits of the note number, left-padded. For example, number 7
            // gives "07" and 1234 gives "34".
            string cNF = nfce.Ide_NumeroNF.ToString().PadLeft(2, '0');
            cNF = cNF.Substring(cNF.Length - 2);

            // The numeric key code is yyMM of the emission date followed by cNF. For example,
            // March 2024 with number 1234 gives 240334.
            nfce.Ide_CodNumericoChaveAcesso = ConversorHelper.Int(string.Format("{0}{1}", nfce.Ide_DataHoraEmissao.ToString("yyMM"), cNF));

            //evita repitição da chave de acesso na mesma composição
            if (nfce.Ide_CodNumericoChaveAcesso == nfce.Ide_NumeroNF)
            {
                // When the code would equal the note number, the month is moved after cNF instead.
                // For example, number 240334 in March 2024 first gives 240334, which collides, so
                // it becomes 243403.
                nfce.Ide_CodNumericoChaveAcesso = ConversorHelper.Int(string.Format("{0}{1}{2}", nfce.Ide_DataHoraEmissao.ToString("yy"), cNF, nfce.Ide_DataHoraEmissao.ToString("MM")));
            }

            // The key without check digit concatenates UF code, yyMM, 14-digit CNPJ, 2-digit
            // model, 3-digit series, 9-digit number, emission type and 8-digit numeric code. With
            // a two-digit UF code that is 43 characters. Any change to Ide_TipoEmissao changes the
            // key.
            string chaveSemDV = string.Format("{0}{1}{2}{3}{4}{5}{6}{7}",
                nfce.Ide_CodUFEmitente,
                nfce.Ide_DataHoraEmissao.ToString("yyMM"),
                nfce.Emit_CNPJ.PadLeft(14, '0'),
                nfce.Ide_ModeloDocumento.PadLeft(2, '0'),
                nfce.Ide_Serie.ToString().PadLeft(3, '0'),
                nfce.Ide_NumeroNF.ToString().PadLeft(9, '0'),
                nfce.Ide_TipoEmissao.ToString(),
                nfce.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0'));

            int digitoVerificador;
            string chaveCompleta = NotaFiscalHelper.GerarChaveCompleta(chaveSemDV, out digitoVerificador);

            // The check digit and key must be stored on the note before the ide builder runs,
            // because that builder reads Ide_DigitoVerificador and Ide_CodNumericoChaveAcesso.
            nfce.Ide_DigitoVerificador = digitoVerificador;
            nfce.Ide_ChaveAcessoNFe = chaveCompleta;

            xInfNFe.Id = string.Format("NFe{0}", chaveCompleta);

            xInfNFe.versao = "4.00";

            xInfNFe.ide = CriarTag_TNFeInfNFeIde_4_00(nfce);
            // The emit, dest and det builders take tpAmb from the finished ide block, and
            // infIntermed reads its indIntermed. For that reason ide has to be built first.
            xInfNFe.emit = CriarTag_TNFeInfNFeEmit_4_00(nfce, xInfNFe.ide.tpAmb);
            xInfNFe.dest = CriarTag_TNFeInfNFeDest_4_00(nfce, xInfNFe.ide.tpAmb); //Destinatario            
            xInfNFe.det = CriarTag_TNFeInfNFeDet_4_00(nfce, xInfNFe.ide.tpAmb);
            xInfNFe.total = CriarTag_TNFeInfNFeTotal_4_00(nfce);
            xInfNFe.transp = CriarTag_TNFeInfNFeTransp_4_00(nfce);
            xInfNFe.pag = CriarTag_TNFeInfNFePag_4_00(nfce);
            xInfNFe.infIntermed = CriarTag_TNFeInfNFeInfIntermed_4_00(nfce, xInfNFe.ide.indIntermed);
            xInfNFe.infAdic = CriarTag_TNFeInfNFeInfAdic_4_00(nfce);
            xInfNFe.infRespTec = CriarTag_TinfRespTec_4_00(nfce);

            XmlDocument xmlEnvioNFCe = Serializacao.Serializar<TEnviNFe>(VEnvioNFCe, "http://www.portalfiscal.inf.br/nfe");

            XmlHelper xmlHelper = new XmlHelper();
            // AjustarXML edits the document before signing, so its changes fall under the
            // signature over infNFe.
            xmlHelper.AjustarXML(nfce, xmlEnvioNFCe);

            // Assina o arquivo XML
            XmlElement xmlAssinado = null;


            // The signature covers the infNFe element and is appended as a child of the first NFe
            // element. If no NFe node exists, the signature is dropped.
            xmlAssinado = AssinarXML.AssinarXmlNfe(xmlEnvioNFCe, "infNFe", certificado);

            XmlNode nodeNFe = xmlEnvioNFCe.GetElementsByTagName("NFe")[0];
            if (nodeNFe != null)
                nodeNFe.AppendChild(xmlAssinado);

            string vasinado = xmlEnvioNFCe.InnerXml;

            if (vasinado == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            nfce.XmlEnvio = xmlEnvioNFCe.InnerXml;

            //Seta novamente a nota e ap[os assinar, registra a tag infNFeSupl
            VEnvioNFCe = Serializacao.XMLParaClasse<TEnviNFe>(xmlEnvioNFCe.InnerXml);
            TNFeInfNFeSupl nFeInfNFeSupl = new TNFeInfNFeSupl();
            VEnvioNFCe.NFe[0].infNFeSupl = nFeInfNFeSupl;

            //Criar o QrCode
            ImpressaoNFCe.QRCodeHelper qRCodeHelper = new ImpressaoNFCe.QRCodeHelper();
            // The QR-code value is computed from the note's fields, which now include the final
            // key. It is stored on the note as well as in the XML.
            nfce.InfoSup_QrCode = qRCodeHelper.CalcularValorQRCode(nfce);
            nFeInfNFeSupl.qrCode = nfce.InfoSup_QrCode;
            nFeInfNFeSupl.urlChave = new NotaFiscalHelper().RetornaURLConsultaQrCode(nfce);

            //Serlaiza para gerar novamente o XML com a tag infSupl
            xmlEnvioNFCe = Serializacao.Serializar<TEnviNFe>(VEnvioNFCe, "http://www.portalfiscal.inf.br/nfe");

            // These two adjustments run on the reserialized document after signing, and they are
            // the last edits before it is returned.
            xmlHelper.RemoverMotDesoneracao(xmlEnvioNFCe);
            xmlHelper.AjustaQrCode(xmlEnvioNFCe);

            return xmlEnvioNFCe;
        }

        /// <summary>
        /// Builds the intermediary block only when ide's indicator equals Item1, copying the
        /// intermediary CNPJ and registration id. Otherwise it returns null, which leaves
        /// infIntermed unset.
        /// </summary>
        private TNFeInfNFeInfIntermed CriarTag_TNFeInfNFeInfIntermed_4_00(NFe entNfe, TNFeInfNFeIdeIndIntermed IndicadorIntermediario)
        {
            TNFeInfNFeInfIntermed xTNF = null;
            if (IndicadorIntermediario == TNFeInfNFeIdeIndIntermed.Item1)
            {
                xTNF = new TNFeInfNFeInfIntermed();

                xTNF.CNPJ = entNfe.Intermediador_CNPJ;
                xTNF.idCadIntTran = entNfe.Intermediador_IdentificacaoCadastro;
            }

            return xTNF;
        }

        private TNFeInfNFeIde CriarTag_TNFeInfNFeIde_4_00(NFe nfce)
        {
            TNFeInfNFeIde xTNF = new TNFeInfNFeIde();
            // Most coded fields follow one pattern: the number is turned into "Item" plus the
            // number and parsed into the schema enum. For example, UF 35 becomes
            // TCodUfIBGE.Item35, and a value with no such member throws ArgumentException.
            string prop = string.Format("Item{0}", nfce.Ide_CodUFEmitente);
            xTNF.cUF = (TCodUfIBGE)Enum.Parse(typeof(TCodUfIBGE), prop);

            //cNF
            //Código numérico que compõe a Chave de Acesso. 
            //Número aleatório gerado pelo emitente para cada NF-e
            //para evitar acessos indevidos da NF-e. (v2.0)

            xTNF.cNF = nfce.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0');

            //natOp
            //Natureza da Operação

            xTNF.natOp = nfce.Ide_NaturezaOperacao;

            //mod
            //Código do Modelo do Documento Fiscal. 
            //“55” – NF-e;
            //“65” – NFC-e
            prop = string.Format("Item{0}", nfce.Ide_ModeloDocumento);
            xTNF.mod = (TMod)Enum.Parse(typeof(TMod), prop);

            xTNF.serie = nfce.Ide_Serie.ToString();

            xTNF.nNF = nfce.Ide_NumeroNF.ToString();

            // The contingency time and justification are written only when a justification exists,
            // as set by the offline branch of TransmitirNFCe.
            if (!string.IsNullOrEmpty(nfce.Ide_JustificativaContig))
            {
                DateTime dt = nfce.Ide_DataHoraEntradaContig;

                if (nfce.FusoHorarioHorasVariacao != 0)
                    dt = dt.AddHours(nfce.FusoHorarioHorasVariacao);

                // The time is shifted by FusoHorarioHorasVariacao hours, and the offset text is
                // appended after a dash with any dashes removed. For example, 10:00 with offset
                // "-03:00" gives "2024-03-05T10:00:00-03:00".
                xTNF.dhCont = string.Format("{0}-{1}", dt.ToString("yyyy-MM-ddTHH:mm:ss"), nfce.FusoHorario.Replace("-", string.Empty));
                xTNF.xJust = nfce.Ide_JustificativaContig;
            }

            DateTime dhEmi = nfce.Ide_DataHoraEmissao;

            if (nfce.FusoHorarioHorasVariacao != 0)
                dhEmi = dhEmi.AddHours(nfce.FusoHorarioHorasVariacao);

            xTNF.dhEmi = string.Format("{0}-{1}", dhEmi.ToString("yyyy-MM-ddTHH:mm:ss"), nfce.FusoHorario.Replace("-", string.Empty));

            //tpNF
            //Tipo de Operação
            //“0” - entrada; 
            //“1” - saída 
            prop = string.Format("Item{0}", nfce.Ide_TipoOperacao);
            xTNF.tpNF = (TNFeInfNFeIdeTpNF)Enum.Parse(typeof(TNFeInfNFeIdeTpNF), prop);

            //   idDest
            //Identificador de local de destino da operação
            //“1” – Operação interna
            //“2” – Operação interestadual
            //“3” – Operação com exterior.(v.2.0)
            //>>> Na NFC-e somente o conteúdo 1 é válido
            prop = string.Format("Item{0}", nfce.Ide_IdentLocalDestino);
            xTNF.idDest = (TNFeInfNFeIdeIdDest)Enum.Parse(typeof(TNFeInfNFeIdeIdDest), prop);

            //cMunFG
            //Informar o município de ocorrência do fato gerador do
            //ICMS. 
            xTNF.cMunFG = nfce.Ide_CodMunicipioGerador.ToString();

            //tpImp
            //Formato de Impressão do DANFE
            //“0” – sem geração de DANFE;
            //“1” – DANFE normal, Retrato;
            //“2” – DANFE normal, Paisagem;
            //“3” – DANFE Simplificado;
            //“4” – DANFE NFC-e
            //>>> Na NFC-e somente o conteúdo 4 é válido
            prop = string.Format("Item{0}", nfce.Ide_TipoImpressao);
            xTNF.tpImp = (TNFeInfNFeIdeTpImp)Enum.Parse(typeof(TNFeInfNFeIdeTpImp), prop);

            //tpEmis
            //Forma de Emissão da NF-e
            //“1” – Normal;
            //“2” – Contingência FS;
            //“3” – Contingência SCAN;
            //“4” – Contingência EPEC;
            prop = string.Format("Item{0}", nfce.Ide_TipoEmissao);
            xTNF.tpEmis = (TNFeInfNFeIdeTpEmis)Enum.Parse(typeof(TNFeInfNFeIdeTpEmis), prop);

            //cDV
            //Dígito Verificador da Chave de Acesso da NF-e
            //(v2.0).
            xTNF.cDV = nfce.Ide_DigitoVerificador.ToString();

            //tpAmb
            //Tipo do Ambiente;
            //“1” – Produção
            //“2” – Homologação
            prop = string.Format("Item{0}", nfce.Ide_Ambiente);
            xTNF.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), prop);

            //finNFe
            //Finalidade de emissão da NF-e: 

            prop = string.Format("Item{0}", nfce.Ide_FinalidadeNFe);
            xTNF.finNFe = (TFinNFe)Enum.Parse(typeof(TFinNFe), prop);
            // The final-consumer indicator is always Item1, whatever the note holds.
            xTNF.indFinal = TNFeInfNFeIdeIndFinal.Item1;

            //indPres
            //Indicador de presença do comprador 
            //no estabelecimento comercial no momento da operação.
            prop = string.Format("Item{0}", nfce.Ide_Presencial.ToString());
            xTNF.indPres = (TNFeInfNFeIdeIndPres)Enum.Parse(typeof(TNFeInfNFeIdeIndPres), prop);


            var propIndicadorIntermediario = string.Format("Item{0}", nfce.Ide_IndicadorIntermediador.ToString());
            // The intermediary indicator is validated up front, even for presence types that will
            // not emit it.
            if (!Enum.IsDefined(typeof(TNFeInfNFeIdeIndIntermed), propIndicadorIntermediario))
                throw new Exception("Indicador do Intermediario inválido!");

            //Indicador de intermediador/marketplace 
            //0 – Operação sem intermediador (em site ou plataforma própria)
            //1 – Operação em site ou plataforma de terceiros (intermediadores/marketplace)
            switch (xTNF.indPres)
            {
                // For presence 1 the indicator is written only when it is Item1. For presence 2,
                // 3, 4 and 9 it is always written, and any other presence value omits it.
                case TNFeInfNFeIdeIndPres.Item1: //1 – Operação presencial
                    if (propIndicadorIntermediario.Equals("Item1"))
                    {
                        xTNF.indIntermed = (TNFeInfNFeIdeIndIntermed)Enum.Parse(typeof(TNFeInfNFeIdeIndIntermed), propIndicadorIntermediario);
                        xTNF.indIntermedSpecified = true;
                    }
                    else
                        xTNF.indIntermedSpecified = false;
                    break;
                //Estas opções obrigam o prrenchimento do indicador Intermediario. 
                case TNFeInfNFeIdeIndPres.Item2: //2 – Operação não presencial, pela Internet
                case TNFeInfNFeIdeIndPres.Item3: //3 – Operação não presencial, Teleatendimento
                case TNFeInfNFeIdeIndPres.Item4: //4 – NFC-e em operação com entrega em domicílio
                case TNFeInfNFeIdeIndPres.Item9: //9 – Operação não presencial, outros
                    xTNF.indIntermed = (TNFeInfNFeIdeIndIntermed)Enum.Parse(typeof(TNFeInfNFeIdeIndIntermed), propIndicadorIntermediario);
                    xTNF.indIntermedSpecified = true;
                    break;
                default:
                    xTNF.indIntermedSpecified = false;
                    break;
            }

            //procEmi
            //Processo de emissão da NF-e
            prop = string.Format("Item{0}", nfce.Ide_ProcessoNFe);
            xTNF.procEmi = (TProcEmi)Enum.Parse(typeof(TProcEmi), prop);

            //verProc
            xTNF.verProc = nfce.Ide_VersaoProcesso.Trim();

            return xTNF;
        }

        /// <summary>
        /// Builds the emitter block from the note's Emit_ fields. tpAmb comes from the already
        /// built ide block.
        /// </summary>
        private TNFeInfNFeEmit CriarTag_TNFeInfNFeEmit_4_00(NFe nfce, TAmb amb)
        {
            TNFeInfNFeEmit xTNF = new TNFeInfNFeEmit();

            //CNPJ
            //Informar o CNPJ ou CPF somente se existir no cadastro. 
            //Preencher com “zeros” não informados.(Antigo ICMS)
            //Número do CNPJ do emitente
            xTNF.ItemElementName = ItemChoiceType2.CNPJ;
            // The emitter is always identified by CNPJ, left-padded with zeros to 14 digits.
            xTNF.Item = nfce.Emit_CNPJ.PadLeft(14, '0');

            //xNome
            //RAZÃO SOCIAL OU NOME DO EMITENTE
            xTNF.xNome = nfce.Emit_NomeRazaoSocial;

            //IE do emitente
            xTNF.IE = nfce.Emit_InscricaoEstadual;

            //IM
            //Inscrição Municipal
            if (!string.IsNullOrEmpty(nfce.Emit_InscricaoMunicipal))
                xTNF.IM = nfce.Emit_InscricaoMunicipal;

            //CNAE
            //Este campo será obrigatório para a NFC-e a partir da 
            //entrada em vigor da Resolução CGSN nº 94/2011
            if (!string.IsNullOrEmpty(nfce.Emit_CNAE) && !string.IsNullOrEmpty(nfce.Emit_InscricaoMunicipal))
                xTNF.CNAE = nfce.Emit_CNAE;

            //CRT
            //Código de Regime Tributário. 
            string prop = string.Format("Item{0}", nfce.Emit_CodigoRegimeTributario);
            xTNF.CRT = (TNFeInfNFeEmitCRT)Enum.Parse(typeof(TNFeInfNFeEmitCRT), prop);

            // In homologation the company name is overwritten after the real one was set, so the
            // real name never reaches the XML.
            if (amb == TAmb.Item2) //2 – Homologação
                xTNF.xNome = "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";

            TEnderEmi xTEE = xTNF.enderEmit = new TEnderEmi();

            //CEP
            xTEE.CEP = nfce.Emit_CEP;

            //CMun
            //Código do Municipio conf. tabela do IBGE
            xTEE.cMun = nfce.Emit_CodMunicipio.ToString();

            //nro
            //Número
            xTEE.nro = string.IsNullOrEmpty(nfce.Emit_Numero) ? "0" : nfce.Emit_Numero;

            //UF 
            //Sigla da unidade da federação
            string uf = nfce.Emit_SiglaUF;
            // The UF abbreviation is parsed directly as an enum name, so it must match a TUfEmi
            // member exactly, such as "SP".
            xTEE.UF = (TUfEmi)Enum.Parse(typeof(TUfEmi), uf);

            //xBairro
            //Bairro
            xTEE.xBairro = nfce.Emit_Bairro;

            //xLgr
            //Logradouro
            xTEE.xLgr = nfce.Emit_Logradouro;

            //xMun 
            //Município
            xTEE.xMun = nfce.Emit_NomeMunicipio;

            return xTNF;
        }
        /// <summary>
        /// Returns null, so no recipient block is written, when both CPF and CNPJ are empty or
        /// numerically zero. A non-numeric value makes Convert.ToDecimal throw.
        /// </summary>
        private TNFeInfNFeDest CriarTag_TNFeInfNFeDest_4_00(NFe nfce, TAmb amb)
        {
            var CPF = nfce.Dest_CPF == "" ? 0 : Convert.ToDecimal(nfce.Dest_CPF);
            var CNPJ = nfce.Dest_CNPJ == "" ? 0 : Convert.ToDecimal(nfce.Dest_CNPJ);


            if (CNPJ == 0 && CPF == 0)
                return null;
            else
            {
                TNFeInfNFeDest xTNF = new TNFeInfNFeDest();

                //CNPJ/CPF
                //Número do CNPJ/CPF do destinatário
                if (CNPJ > 0)
                {
                    xTNF.ItemElementName = ItemChoiceType3.CNPJ;
                    xTNF.Item = nfce.Dest_CNPJ.PadLeft(14, '0');
                }
                else
                {
                    xTNF.ItemElementName = ItemChoiceType3.CPF;
                    xTNF.Item = nfce.Dest_CPF.PadLeft(11, '0');
                }

                //xNome
                xTNF.xNome = nfce.Dest_NomeRazaoSocial;
                if (amb == TAmb.Item2) //2 – Homologação
                    xTNF.xNome = "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";

                //indIEDest
                //Indicador da IE do Destinatário:
                string prop = string.Format("Item{0}", nfce.Dest_IndicadorIE);
                xTNF.indIEDest = (TNFeInfNFeDestIndIEDest)Enum.Parse(typeof(TNFeInfNFeDestIndIEDest), prop);

                // The recipient IE is copied only when the IE indicator is Item1.
                if (xTNF.indIEDest == TNFeInfNFeDestIndIEDest.Item1)
                    xTNF.IE = nfce.Dest_InscricaoEstadual;

                // The address block is written only when a street is given. In that case the UF
                // abbreviation must parse as TUf, while the complement and CEP stay optional.
                if (!string.IsNullOrEmpty(nfce.Dest_Logradouro))
                {
                    TEndereco xTEndereco = xTNF.enderDest = new TEndereco();

                    //xLgr
                    //logradouro
                    xTEndereco.xLgr = nfce.Dest_Logradouro;

                    //nro
                    //número
                    xTEndereco.nro = nfce.Dest_Numero;

                    //xBairro 
                    //bairro
                    xTEndereco.xBairro = nfce.Dest_Bairro;

                    //xCpl 
                    //completo
                    if (!string.IsNullOrEmpty(nfce.Dest_Complemento))
                        xTEndereco.xCpl = nfce.Dest_Complemento;

                    //cMun
                    //Código do Municipio conf. tabela do IBGE
                    xTEndereco.cMun = nfce.Dest_CodMunicipio.ToString();

                    //xMun
                    //Nome do Municipio caso brasil
                    xTEndereco.xMun = nfce.Dest_NomeMunicipio;

                    TUf enumUf = (TUf)Enum.Parse(typeof(TUf), nfce.Dest_SiglaUF);
                    xTEndereco.UF = enumUf;

                    //CEP
                    //CEP
                    if (!string.IsNullOrEmpty(nfce.Dest_CEP))//Não é obrigatório informar o CEP na NFC-e.
                        xTEndereco.CEP = nfce.Dest_CEP;
                }

                return xTNF;
            }
        }
    }
}
