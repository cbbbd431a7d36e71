/*
 * Builds the parts of an NFC-e as schema-generated objects and turns them into XML ready to send.
 * GerarXMLEnvio is the entry point. Based on TransmitirNFe4_00, it takes either the layout 3.10
 * path (GerarNFCe with its ide, emit and other tag builders) or the 4.00 path, and then wraps the
 * result in the matching SOAP envelope. Separate _4_00 builders produce the 4.00 transport,
 * payment, additional-info and technical-responsible tags. All builders read from the same NFe
 * entity, and GerarNFCe also writes the generated numeric code, check digit, key, XML and QR code
 * back into it, so the order of its steps matters. Entity codes become schema enums by prefixing
 * "Item" and calling Enum.Parse, which throws for values the schema does not define.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Net.Security;
using System.Web.Services.Protocols;

using Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;
using mVec = Jalritor.NF_e.UtilNFe.ValidarCampo;


using System.Xml.Serialization;




namespace Jalritor.NF_e
{
	public partial class EnvioNFCe
	{
        /// <summary>
        /// Fills the transp group from the Trans_, VeiTrans_, Vol_ and ListaReboques fields. For
        /// freight mode 9 only modFrete is set. Otherwise a transporta block is always created,
        /// even when every carrier field is empty.
        /// </summary>
        private TNFeInfNFeTransp CriarTag_TNFeInfNFeTransp_4_00(NFe nfce)
        {
            TNFeInfNFeTransp transp = new TNFeInfNFeTransp();
            
            // For example, freight mode 9 becomes "Item9", the member name used by the generated
            // enum.
            string modFrete = $"Item{nfce.Trans_ModoFrete.ToString()}";
            transp.modFrete = (TNFeInfNFeTranspModFrete)Enum.Parse(typeof(TNFeInfNFeTranspModFrete), modFrete);

            //Não está previsto o Transportador na NFCe
            //Em caso de Pedido Pronto Entrega, será gerada NF-e
            if (nfce.Trans_ModoFrete == 9)
                return transp;

            // An empty string counts as 0, so it selects neither document, and a non-numeric value
            // makes Convert.ToDecimal throw. The numbers only decide which document is present;
            // the original strings are what get written.
            decimal cpf = nfce.Trans_CPF == "" ? 0 : Convert.ToDecimal(nfce.Trans_CPF);
            decimal cnpj = nfce.Trans_CNPJ == "" ? 0 : Convert.ToDecimal(nfce.Trans_CNPJ);

            transp.transporta = new TNFeInfNFeTranspTransporta();
            TNFeInfNFeTranspTransporta transporta = transp.transporta;
            // CNPJ takes precedence over CPF when both are non-zero, and with neither the document
            // choice stays unset. Short values are left-padded, e.g. CNPJ "123" becomes
            // "00000000000123".
            if (cnpj > 0)
            {
                transporta.ItemElementName = ItemChoiceType6.CNPJ;
                transporta.Item = nfce.Trans_CNPJ?.PadLeft(14, '0');
            }
            else if (cpf > 0)
            {
                transporta.ItemElementName = ItemChoiceType6.CPF;
                transporta.Item = nfce.Trans_CPF?.PadLeft(11, '0');
            }

            if (!string.IsNullOrEmpty(nfce.Trans_InscricaoEstadual))
                transporta.IE = nfce.Trans_InscricaoEstadual;

            // UF is a value-type enum, so UFSpecified tells XmlSerializer whether to write it. The
            // code is upper-cased first, so "sp" parses as SP.
            if (nfce.Trans_SiglaUF != null && nfce.Trans_SiglaUF != string.Empty)
            {
                TUf uf = (TUf)Enum.Parse(typeof(TUf), nfce.Trans_SiglaUF.ToUpper());
                transporta.UF = uf;
                transporta.UFSpecified = true;
            }
            else
            {
                transporta.UFSpecified = false;
            }

            if (!string.IsNullOrEmpty(nfce.Trans_EnderecoCompleto))
                transporta.xEnder = nfce.Trans_EnderecoCompleto;

            if (!string.IsNullOrEmpty(nfce.Trans_NomeMunicipio))
                transporta.xMun = nfce.Trans_NomeMunicipio;

            if (!string.IsNullOrEmpty(nfce.Trans_NomeRazaoSocial))
                transporta.xNome = nfce.Trans_NomeRazaoSocial;

            // Items and ItemsElementName are parallel arrays: each object added needs its element
            // name at the same position. The order used here (vehicle first, then trailers in list
            // order) is the order written.
            List<object> itens = new List<object>();
            List<ItemsChoiceType5> itensElementName = new List<ItemsChoiceType5>();

            // Vehicle and trailer elements are added only when the destination indicator is not 2.
            if (nfce.Ide_IdentLocalDestino != 2)
            {
                if (!string.IsNullOrEmpty(nfce.VeiTrans_Placa))
                {
                    TVeiculo veiculo = new TVeiculo();
                    veiculo.placa = nfce.VeiTrans_Placa.ToUpper();

                    if (!string.IsNullOrEmpty(nfce.VeiTrans_SiglaUF))
                    {
                        TUf uf = (TUf)Enum.Parse(typeof(TUf), nfce.VeiTrans_SiglaUF.ToUpper());
                        veiculo.UF = uf;
                    }

                    if (!string.IsNullOrEmpty(nfce.VeiTrans_RNTC))
                        veiculo.RNTC = nfce.VeiTrans_RNTC;

                    itens.Add(veiculo);
                    itensElementName.Add(ItemsChoiceType5.veicTransp);
                }

                if (nfce.ListaReboques.Count > 0)
                {
                    TVeiculo veicReb;
                    // Each trailer needs a plate and a UF that parses into TUf; RNTC is optional.
                    foreach (NFeReboque reb in nfce.ListaReboques)
                    {
                        veicReb = new TVeiculo();
                        veicReb.placa = reb.Placa.ToUpper();
                        TUf uf = (TUf)Enum.Parse(typeof(TUf), reb.UF.ToUpper());
                        veicReb.UF = uf;

                        if (!string.IsNullOrEmpty(reb.RNTC))
                            veicReb.RNTC = reb.RNTC;

                        itens.Add(veicReb);
                        itensElementName.Add(ItemsChoiceType5.reboque);
                    }
                }
            }

            // Both arrays are assigned only when at least one vehicle was added; otherwise they
            // stay null.
            if (itens.Count > 0)
            {
                transp.Items = itens.ToArray();
                transp.ItemsElementName = itensElementName.ToArray();
            }

            // Exactly one vol element is always emitted, and its fields stay empty when no Vol_
            // data is set.
            TNFeInfNFeTranspVol v1 = new TNFeInfNFeTranspVol();
            transp.vol = new TNFeInfNFeTranspVol[1];
            transp.vol[0] = v1;

            if (!string.IsNullOrEmpty(nfce.Vol_Especie))
                v1.esp = nfce.Vol_Especie;

            if (!string.IsNullOrEmpty(nfce.Vol_Marca))
                v1.marca = nfce.Vol_Marca;

            // A numbering of "0" is treated as absent.
            if (!string.IsNullOrEmpty(nfce.Vol_Numeracao))
                if (nfce.Vol_Numeracao != "0")
                    v1.nVol = nfce.Vol_Numeracao;

            // Weights are written only when positive, formatted by ValidarCampoDecimal with the
            // three-decimal setting and a '.' separator.
            if (nfce.Vol_PesoBruto > 0)
                v1.pesoB = ValidarCampo.ValidarCampoDecimal(nfce.Vol_PesoBruto, _decimal3casas, '.');
            if (nfce.Vol_PesoLiquido > 0)
                v1.pesoL = ValidarCampo.ValidarCampoDecimal(nfce.Vol_PesoLiquido, _decimal3casas, '.');

            if (nfce.Vol_Quantidade > 0)
                v1.qVol = nfce.Vol_Quantidade.ToString();


            // At most one seal is written, taken from Vol_nLacre.
            if (!string.IsNullOrEmpty(nfce.Vol_nLacre))
            {
                TNFeInfNFeTranspVolLacres l1 = new TNFeInfNFeTranspVolLacres();
                v1.lacres = new TNFeInfNFeTranspVolLacres[1];
                v1.lacres[0] = l1;
                l1.nLacre = nfce.Vol_nLacre;
            }

            return transp;
        }

        /// <summary>
        /// Creates one detPag for each entry of ListaFormasPagamento, in list order; an empty list
        /// yields an empty detPag array. Change (vTroco) is written only when positive.
        /// </summary>
        private TNFeInfNFePag CriarTag_TNFeInfNFePag_4_00(NFe nfce)
        {
            TNFeInfNFePag pag = new TNFeInfNFePag();

            List<TNFeInfNFePagDetPag> lstFormapag = new List<TNFeInfNFePagDetPag>();
            foreach (NFeFormaPagamento f in nfce.ListaFormasPagamento)
            {
                TNFeInfNFePagDetPag formapag = new TNFeInfNFePagDetPag();

                // Code 90 leaves indPag unspecified. Any other code takes indPag from the
                // document-level Ide_IndicadorFormaPgto, not from the payment entry, so every
                // paying entry gets the same indicator.
                if (!f.FormaPagamento.Equals(90)) //Sem pagamento
                {
                    string indPag = nfce.Ide_IndicadorFormaPgto.ToString();
                    string formaIndPag = $"Item{indPag}";
                    // Checked with IsDefined so an unknown indicator raises this readable message
                    // instead of Enum.Parse's exception.
                    if (!Enum.IsDefined(typeof(TNFeInfNFePagDetPagIndPag), formaIndPag))
                        throw new Exception("Indicador da Forma de Pagamento inválido!");

                    formapag.indPag = (TNFeInfNFePagDetPagIndPag)Enum.Parse(typeof(TNFeInfNFePagDetPagIndPag), formaIndPag);                    
                    formapag.indPagSpecified = true;
                }
                else
                {
                    formapag.indPagSpecified = false;
                }

                string fpg = string.Empty;
                // tPag is a two-digit code: 3 becomes "03", while 10 or 99 pass through unchanged.
                if (f.FormaPagamento.ToString().Length == 1)
                    fpg = $"{f.FormaPagamento.ToString().PadLeft(2, '0')}";
                else
                    fpg = $"{f.FormaPagamento.ToString()}";
              
                
                formapag.tPag = fpg;

                //Campo xPag Faz parte da versão v4.00 da NFe
                if (f.FormaPagamento == 99)
                    formapag.xPag = "Credito/Adiantamento";

                // The amount is formatted with the two-decimal setting and a '.' separator.
                formapag.vPag = ValidarCampo.ValidarCampoDecimal(f.Valor, _decimal2casas, '.');
                
                //Informações referentes a cartões
                if (f.FormaPagamento == 3 || f.FormaPagamento == 4)
                {
                    // Card details are added only for codes 3 and 4. tpIntegra is parsed from
                    // "Item" plus Card_TipoIntegracao and throws for unknown values; tBand is
                    // copied as is.
                    TNFeInfNFePagDetPagCard card = new TNFeInfNFePagDetPagCard();

                    if (!string.IsNullOrEmpty(f.Card_NumAutorizacao))
                        card.cAut = f.Card_NumAutorizacao;

                    if (!string.IsNullOrEmpty(f.Card_Cnpj))
                        card.CNPJ = f.Card_Cnpj;
                    
                    card.tpIntegra = (TNFeInfNFePagDetPagCardTpIntegra)Enum.Parse(typeof(TNFeInfNFePagDetPagCardTpIntegra), $"Item{f.Card_TipoIntegracao}");
                    card.tBand = f.Card_Band;
                    formapag.card = card;
                }

                lstFormapag.Add(formapag);
            }

            pag.detPag = lstFormapag.ToArray();

            if (nfce.Pag_ValorTroco > 0)
                pag.vTroco = ValidarCampo.ValidarCampoDecimal(nfce.Pag_ValorTroco, _decimal2casas, '.');

            return pag;
        }

        /// <summary>
        /// The infAdic element is always returned, and it is empty when there is no complementary
        /// info. En and em dashes are stripped, e.g. "a – b" becomes "a  b".
        /// </summary>
        private TNFeInfNFeInfAdic CriarTag_TNFeInfNFeInfAdic_4_00(NFe nfce)
        {
            TNFeInfNFeInfAdic info = new TNFeInfNFeInfAdic();

            if (nfce.Info_Complementares != string.Empty && nfce.Info_Complementares != null)
            {
                info.infCpl = nfce.Info_Complementares;
                //o "–" e "—" estão sendo recusados pelo schema, portanto apagar essa digitação
                
                info.infCpl = info.infCpl.Replace("–", "").Replace("—", "");
                
            }

            return info;
        }

        /// <summary>
        /// Copies the contact data from a ResponsavelTecnico built for this document. idCSRT and
        /// hashCSRT are set only when its csrt is non-empty.
        /// </summary>
        private TInfRespTec CriarTag_TinfRespTec_4_00(NFe entNfe)
        {
            TInfRespTec infRespTec = new TInfRespTec();

            ResponsavelTecnico rec = new ResponsavelTecnico(entNfe);

            infRespTec.CNPJ = rec.cnpj;
            infRespTec.xContato = rec.contato;
            infRespTec.email = rec.email;
            infRespTec.fone = rec.fone;

            if (!string.IsNullOrEmpty(rec.csrt))
            {
                infRespTec.idCSRT = rec.idCSRT;
                infRespTec.hashCSRT = rec.hashCSRT;
            }

            return infRespTec;
        }

        //--Envelope XML de envio de NF-e (Usado para fazer o envio da NF-e ao SEFAZ)
        private XmlDocument CriarEnvelope_4_00(XmlDocument xmlNFe, string codUF)
        {
            // Count() here is LINQ over the string's characters, so this rejects an empty
            // template.
            if (SOAP_Envelopes.SOAP_Request_NFCeRecepcao_v4_00.Count() == 0)
                throw new Exception("O envelope SOAP da NF-e de envio não foi localizado");

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(SOAP_Envelopes.SOAP_Request_NFCeRecepcao_v4_00);


            // Without an nfeDadosMsg element, the template is returned without the NFe content.
            if (doc.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode nodeNFDadosMsg = doc.GetElementsByTagName("nfeDadosMsg")[0];

                // Removes the first child node of xmlNFe, which alters the caller's document. If
                // that node is an XML declaration it has to go, because a declaration cannot
                // appear inside an element. The remaining content then becomes the inner XML of
                // nfeDadosMsg.
                xmlNFe.RemoveChild(xmlNFe.FirstChild);

                nodeNFDadosMsg.InnerXml = xmlNFe.InnerXml;
            }

            return doc;
        }

         //--Método que FAZ todo o processo de envio da NFC-e (ASSINATURA, ENVIO , RECEBIMENTO DAS INFORMAÇÕES NECESSÁRIAS)
        public NFe GerarXMLEnvio(NFe nfce, X509Certificate2 certificado)
        {
            // Any exception from generation, signing or envelope building is caught and stored in
            // Motivo as "Erro: " plus its message. XmlEnvio then keeps whatever it held when the
            // failure happened. The same nfce instance is returned in both cases.
            try
            {
                XmlDocument documentoXmlNfe = null;
                XmlDocument envelope = null;

                if (nfce.TransmitirNFe4_00 == false)
                {
                    documentoXmlNfe = this.GerarNFCe(nfce, certificado);

                    envelope = this.CriarEnvelope(documentoXmlNfe, nfce.Ide_CodUFEmitente.ToString());
                }
                else
                {
                    documentoXmlNfe = this.GerarNFCe_4_00(nfce, certificado);

                    envelope = this.CriarEnvelope_4_00(documentoXmlNfe, nfce.Ide_CodUFEmitente.ToString());
                }

                // XmlEnvio ends up holding the full SOAP envelope, replacing any value stored in
                // it during generation.
                nfce.XmlEnvio = envelope.InnerXml;

            }
            catch(Exception ex)
            {
                nfce.Motivo = "Erro: " + ex.Message;
            }

            return nfce;
        }

        private XmlDocument CriarEnvelope(XmlDocument xmlNFe, string codUF)
        {
            if (SOAP_Envelopes.SOAP_Request_NfCeRecepcao2_v3_10.Count() == 0)
                throw new Exception("O envelope SOAP da NF-e de envio não foi localizado");

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(SOAP_Envelopes.SOAP_Request_NfCeRecepcao2_v3_10);


            // The 3.10 envelope also gets its first cUF element, when present, set to the
            // emitter's UF code.
            if (doc.GetElementsByTagName("cUF").Count > 0)
            {
                XmlNode nodeCUF = doc.GetElementsByTagName("cUF")[0];

                nodeCUF.InnerText = codUF;
            }

            if (doc.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode nodeNFDadosMsg = doc.GetElementsByTagName("nfeDadosMsg")[0];

                xmlNFe.RemoveChild(xmlNFe.FirstChild);

                nodeNFDadosMsg.InnerXml = xmlNFe.InnerXml;
            }

            return doc;
        }

        /// <summary>
        /// Builds, signs and completes a layout 3.10 NFC-e inside a TEnviNFe batch with idLote "0"
        /// and indSinc Item0. The order matters: key fields come first because ide reads the
        /// numeric code and check digit, signing comes next, and the QR code is added last. To add
        /// it, the signed XML is deserialized, infNFeSupl is attached, and the result is serialized
        /// again.
        /// </summary>
        public XmlDocument GerarNFCe(NFe nfce, X509Certificate2 certificado)
        {
            Schemas.leiauteNFe_v3_10.TEnviNFe envi = new Schemas.leiauteNFe_v3_10.TEnviNFe();

            envi.idLote = "0";
            envi.indSinc = Schemas.leiauteNFe_v3_10.TEnviNFeIndSinc.Item0;
            envi.versao = "3.10";

            Schemas.leiauteNFe_v3_10.TNFe nfe = new Schemas.leiauteNFe_v3_10.TNFe();
            envi.NFe = new Schemas.leiauteNFe_v3_10.TNFe[1];
            envi.NFe[0] = nfe;

            Schemas.leiauteNFe_v3_10.TNFeInfNFe infNfe = new Schemas.leiauteNFe_v3_10.TNFeInfNFe();
            nfe.infNFe = infNfe;

            //Gera o código numérico randomicamente
            Random rand = new Random();
            // The numeric code is drawn from NumeroNF + 1 up to 99999998, since the upper bound is
            // exclusive. For example, NumeroNF 500 gives 501..99999998. Random.Next throws if
            // NumeroNF + 1 exceeds 99999999.
            nfce.Ide_CodNumericoChaveAcesso = rand.Next(nfce.Ide_NumeroNF + 1, 99999999);


            // Padded parts have fixed widths: CNPJ 14, model 2, series 3, number 9, numeric code
            // 8. For example, series 1 gives "001" and number 123 gives "000000123". UF,
            // year-month and emission type are written as they are.
            string chaveAcesso = string.Format("{0}{1}{2}{3}{4}{5}{6}{7}", nfce.Ide_CodUFEmitente,
                                                                           nfce.Ide_DataHoraEmissao.ToString("yyMM"),
                                                                           nfce.Emit_CNPJ.PadLeft(14, '0'),
                                                                           nfce.Ide_ModeloDocumento.PadLeft(2, '0'),
                                                                           nfce.Ide_Serie.ToString().PadLeft(3, '0'),
                                                                           nfce.Ide_NumeroNF.ToString().PadLeft(9, '0'),
                                                                           nfce.Ide_TipoEmissao,
                                                                           nfce.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0'));

            int dv = 0;
            // GerarChaveCompleta returns the complete key and gives the check digit through dv.
            // Both are stored on nfce so that CriarTag_TNFeInfNFeIde can copy the digit into cDV.
            String ch = NotaFiscalHelper.GerarChaveCompleta(chaveAcesso, out dv);

            nfce.Ide_DigitoVerificador = dv;
            nfce.Ide_ChaveAcessoNFe = ch;

            infNfe.Id = string.Format("NFe{0}", ch);
            infNfe.versao = "3.10";

            // ide is built first because emit, dest and det take its tpAmb.
            infNfe.ide  = this.CriarTag_TNFeInfNFeIde(nfce);
            infNfe.emit = this.CriarTag_TNFeInfNFeEmit(nfce, infNfe.ide.tpAmb);
            infNfe.dest = this.CriarTag_TNFeInfNFeDest(nfce, infNfe.ide.tpAmb);
            infNfe.det  = this.CriarTag_TNFeInfNFeDet(nfce, infNfe.ide.tpAmb);
            infNfe.total = this.CriarTag_TNFeInfNFeTotal(nfce);
            infNfe.transp = this.CriarTag_TNFeInfNFeTransp(nfce);
            
            //v2.00 PL006, obrigaoria
            infNfe.pag = this.CriarTag_TNFeInfNFePag(nfce);
            infNfe.infAdic = this.CriarTag_TNFeInfNFeInfAdic(nfce);

            //Serializa a Tag NFe para o formato XmlDocument
            XmlDocument doc = Serializacao.Serializar(envi, "http://www.portalfiscal.inf.br/nfe");

            //Ajusta as tags finais com o Nome Correto, pois a tag Nome gera conflitos
            XmlHelper helper = new XmlHelper();
            // AjustarXML runs before signing, so its changes are already in place when the
            // signature is computed.
            helper.AjustarXML(nfce, doc);

            //Assina o arquivo
            XmlElement signEle = AssinarXML.AssinarXmlNfe(doc, "infNFe", certificado);
            // The signature element goes into the first NFe element; if there is none, it is not
            // appended.
            XmlNode nfeNode = doc.GetElementsByTagName("NFe")[0];

            if (nfeNode != null)
                nfeNode.AppendChild(signEle);

            string headerXmlNFe = doc.InnerXml;

            if (headerXmlNFe == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            // This intermediate XmlEnvio holds the signed XML without the QR code.
            nfce.XmlEnvio = doc.InnerXml;

            #region Informações referentes ao QRCode

            //Deserializa a tag para continuar o processo de montagem do conteúdo do XMl
            envi = Serializacao.XMLParaClasse<Schemas.leiauteNFe_v3_10.TEnviNFe>(doc.InnerXml);

            // infNFeSupl is created on the deserialized object, after the signature has already
            // been computed.
            Schemas.leiauteNFe_v3_10.TNFeInfNFeSupl infSupl = new Schemas.leiauteNFe_v3_10.TNFeInfNFeSupl();
            envi.NFe[0].infNFeSupl = infSupl;

            //Retorna o valor do QR Code que será incluido no arquivo XML
            ImpressaoNFCe.QRCodeHelper helperQrCode = new ImpressaoNFCe.QRCodeHelper();
            // The QR code value is computed from nfce after the access key and the other generated
            // fields have been stored on it.
            nfce.InfoSup_QrCode = helperQrCode.CalcularValorQRCode(nfce);

            infSupl.qrCode = nfce.InfoSup_QrCode;

            //Serializa a Tag NFe para o formato XmlDocument
            doc = Serializacao.Serializar(envi, "http://www.portalfiscal.inf.br/nfe");

            helper.RemoverMotDesoneracao(doc);
            helper.AjustaQrCode(doc);


            #endregion

            return doc;
        }

        /// <summary>
        /// Maps the identification fields. It relies on Ide_CodNumericoChaveAcesso and
        /// Ide_DigitoVerificador already being set by GerarNFCe.
        /// </summary>
        private Schemas.leiauteNFe_v3_10.TNFeInfNFeIde CriarTag_TNFeInfNFeIde(NFe nfce)
        {
            Schemas.leiauteNFe_v3_10.TNFeInfNFeIde ide = new Schemas.leiauteNFe_v3_10.TNFeInfNFeIde();
            
            string codUfIBGE = $"Item{nfce.Ide_CodUFEmitente}";
            ide.cUF = (Schemas.leiauteNFe_v3_10.TCodUfIBGE)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TCodUfIBGE), codUfIBGE);

            // Padded to 8 digits to match the numeric code inside the access key, e.g. 4321
            // becomes "00004321".
            ide.cNF = nfce.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0');

            ide.natOp = nfce.Ide_NaturezaOperacao;

            string indiPag = $"Item{nfce.Ide_IndicadorFormaPgto}";
            ide.indPag = (Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIndPag)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIndPag), indiPag);

            string codModelo = $"Item{nfce.Ide_ModeloDocumento}";
            ide.mod = (Schemas.leiauteNFe_v3_10.TMod)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TMod), codModelo);

            ide.serie = nfce.Ide_Serie.ToString();
            ide.nNF = nfce.Ide_NumeroNF.ToString();

            DateTime dhEmi = nfce.Ide_DataHoraEmissao;

            // The contingency time and justification are written only when a justification exists.
            if (!string.IsNullOrEmpty(nfce.Ide_JustificativaContig))
            {
                DateTime dataHoraEntradaContig = nfce.Ide_DataHoraEntradaContig;

                if (nfce.FusoHorarioHorasVariacao != 0)
                    dataHoraEntradaContig = dataHoraEntradaContig.AddHours(nfce.FusoHorarioHorasVariacao);

                // The offset is always written as negative: the minus signs in FusoHorario are
                // removed and one "-" is prefixed, so both "-03:00" and "03:00" give "-03:00". The
                // time is first shifted by FusoHorarioHorasVariacao hours, e.g. a value of 1 turns
                // 10:00 into 11:00.
                ide.dhCont = $"{dataHoraEntradaContig.ToString("yyyy-MM-ddTHH:mm:ss")}{"-"}{nfce.FusoHorario.Replace("-", string.Empty)}"; // "-02:00";
                
                ide.xJust = nfce.Ide_JustificativaContig;
            }


            //Horários do GSAN estavam fora do periodo do horário de verão
            if (nfce.FusoHorarioHorasVariacao != 0)
                dhEmi = dhEmi.AddHours(nfce.FusoHorarioHorasVariacao);

            // The emission time gets the same hour shift and offset format as dhCont.
            ide.dhEmi = $"{dhEmi.ToString("yyyy-MM-ddTHH:mm:ss")}{"-"}{nfce.FusoHorario.Replace("-", string.Empty)}"; // "-02:00";


            //Tipo Operação
            string tpNF = $"Item{nfce.Ide_TipoOperacao}";
            ide.tpNF = (Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpNF)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpNF), tpNF);            

            string destOperacao = $"Item{nfce.Ide_IdentLocalDestino}";
            ide.idDest = (Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIdDest)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIdDest), destOperacao);


            //Código do Fato Gerador
            ide.cMunFG = nfce.Ide_CodMunicipioGerador.ToString();

            string tipoImpressao = $"Item{nfce.Ide_TipoImpressao}";
            ide.tpImp = (Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpImp)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpImp), tipoImpressao);

            string tpEmis = $"Item{nfce.Ide_TipoEmissao}"; 
            ide.tpEmis = (Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpEmis)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpEmis), tpEmis);

            //Número do digito Verificador
            ide.cDV = nfce.Ide_DigitoVerificador.ToString();

            //Tipo Ambiente
            string amb = $"Item{nfce.Ide_Ambiente}";
            ide.tpAmb = (Schemas.leiauteNFe_v3_10.TAmb)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TAmb), amb);

            string finNFe = $"Item{nfce.Ide_FinalidadeNFe}";
            ide.finNFe = (Schemas.leiauteNFe_v3_10.TFinNFe)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TFinNFe), finNFe);

            // indFinal is fixed to Item1 whatever the entity holds.
            ide.indFinal = Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIndFinal.Item1;

            string indPresenca = $"Item{nfce.Ide_Presencial.ToString()}";
            ide.indPres = (Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIndPres)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIndPres), indPresenca);

            string indProcesso = $"Item{nfce.Ide_ProcessoNFe}";
            ide.procEmi = (Schemas.leiauteNFe_v3_10.TProcEmi)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TProcEmi), indProcesso);

            // Requires a non-null Ide_VersaoProcesso; surrounding spaces are trimmed.
            ide.verProc = nfce.Ide_VersaoProcesso.Trim();

            
            return ide;
        }

        /// <summary>
        /// The emitter document is always a CNPJ, padded to 14 digits.
        /// </summary>
        private Schemas.leiauteNFe_v3_10.TNFeInfNFeEmit CriarTag_TNFeInfNFeEmit(NFe nfce, Schemas.leiauteNFe_v3_10.TAmb amb)
        {
            Schemas.leiauteNFe_v3_10.TNFeInfNFeEmit emit = new Schemas.leiauteNFe_v3_10.TNFeInfNFeEmit();

            emit.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType2.CNPJ;
            emit.Item = nfce.Emit_CNPJ.PadLeft(14, '0');
            emit.xNome = nfce.Emit_NomeRazaoSocial;

            emit.IE = nfce.Emit_InscricaoEstadual;           

            if (!string.IsNullOrEmpty(nfce.Emit_InscricaoMunicipal))
                emit.IM = nfce.Emit_InscricaoMunicipal;

            if (!string.IsNullOrEmpty(nfce.Emit_CNAE))
                emit.CNAE = nfce.Emit_CNAE;

            string regime = $"Item{nfce.Emit_CodigoRegimeTributario}";
            emit.CRT = (Schemas.leiauteNFe_v3_10.TNFeInfNFeEmitCRT)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TNFeInfNFeEmitCRT), regime);

            // In homologation (TAmb.Item2), the name set above is replaced by the fixed test text,
            // so the order of these assignments matters.
            if (amb == Schemas.leiauteNFe_v3_10.TAmb.Item2)
                emit.xNome = "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";

            Schemas.leiauteNFe_v3_10.TEnderEmi enderEmit = emit.enderEmit = new Schemas.leiauteNFe_v3_10.TEnderEmi();
            enderEmit.CEP = nfce.Emit_CEP;
            enderEmit.cMun = nfce.Emit_CodMunicipio.ToString();

            // A missing street number is written as "0".
            enderEmit.nro = string.IsNullOrEmpty( nfce.Emit_Numero) ? "0" : nfce.Emit_Numero;

            string uf = nfce.Emit_SiglaUF;
            // The UF is parsed without upper-casing, so Emit_SiglaUF must already match the case
            // of the TUfEmi member.
            enderEmit.UF = (Schemas.leiauteNFe_v3_10.TUfEmi)Enum.Parse(typeof(Schemas.leiauteNFe_v3_10.TUfEmi), uf);

            enderEmit.xBairro = nfce.Emit_Bairro;
            enderEmit.xLgr = nfce.Emit_Logradouro;
            enderEmit.xMun = nfce.Emit_NomeMunicipio;
            return emit;
        }
	}
}
