/*
 * Requests that a range of NF-e or NFC-e numbers be voided at the tax authority.
 * `SolicitarInutilizacao` picks the service URL and builds a signed `inutNFe` body through the
 * 3.10 or 4.00 builder. It then wraps that body in the matching SOAP envelope, validates the
 * envelope (4.00 only), saves it, transmits it and hands the reply to `ProcessarRetorno`. The same
 * request object carries the inputs, the generated `TagId` and the returned status, protocol and
 * receipt time back to the caller. Any exception is turned into a message in `xMotivo` instead of
 * propagating, so callers detect failure through that object.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10;
using Jalritor.NF_e.UtilNFe;
using Jalritor.Util;
using System;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NF_e
{
    public class InutilizaNumeracao
    {
        /// <summary>
        /// Writes the request and response XML files to disk.
        /// </summary>
        private XmlHelper xmlHelper = new XmlHelper();

        /// <summary>
        /// Order matters here: the builder sets `TagId`, which `SalvarXML` uses when naming files,
        /// so saving must come after building. Model "65" stores files in the NFC-e folders; any
        /// other model uses the NF-e folders.
        /// </summary>
        public InutilizacaoNumeracaoNFe SolicitarInutilizacao(InutilizacaoNumeracaoNFe inutilNumNfe, X509Certificate2 certificado)
        {
            try
            {
                var url = WebServiceURL.DefineURLInutilizacao(inutilNumNfe);

                // The folders used for saved requests and responses derive from `Path_Salvar`.
                Patch_Arquivos patchArquivos = new Patch_Arquivos(null, inutilNumNfe.Path_Salvar);

                XmlDocument xmlInu;
                XmlDocument cabec;

                if (!inutilNumNfe.TransmitirNFe4_00)
                {
                    xmlInu = GerarXml(inutilNumNfe, certificado, url);
                    cabec = CriarEnvelopeInutNum(xmlInu, inutilNumNfe.CodUf);
                }
                else
                {
                    xmlInu = GerarXml_4_00(inutilNumNfe, certificado, url);
                    cabec = CriarEnvelopeInutNum_4_00(xmlInu, inutilNumNfe.CodUf);
                }

                // The 4.00 envelope is validated before anything is stored or sent, so a rejected
                // envelope is never written to disk.
                if (inutilNumNfe.TransmitirNFe4_00)
                    ValidarXml.ValidaXMLInutilizacaoNumeracao_4_00(cabec);

                if (inutilNumNfe.Modelo.Equals("65"))
                    xmlHelper.SalvarXML(cabec, inutilNumNfe.TagId, patchArquivos.Inutilizacao_Numeracao_EnvioNFCe, Tipo_Prefixo_Arquivo_NFE.inut_);
                else
                    xmlHelper.SalvarXML(cabec, inutilNumNfe.TagId, patchArquivos.Inutilizacao_Numeracao_EnvioNFe, Tipo_Prefixo_Arquivo_NFE.inut_);

                Transmissao envio = new Transmissao();
                // The SOAP envelope is sent with the same certificate that signed `infInut`.
                XmlDocument xmlRetorno = envio.TransmitirNFE(cabec, certificado, url, null, true);

                ProcessarRetorno(inutilNumNfe, xmlRetorno);

                // `nProt` is set only by `ProcessarRetorno` on an accepted status, so the response
                // file is written only on success.
                if (inutilNumNfe.nProt != null)
                {
                    if (inutilNumNfe.Modelo.Equals("65"))
                        xmlHelper.SalvarXML(xmlRetorno, inutilNumNfe.TagId, patchArquivos.Inutilizacao_Numeracao_RetornoNFCe, Tipo_Prefixo_Arquivo_NFE.inut_ret);
                    else
                        xmlHelper.SalvarXML(xmlRetorno, inutilNumNfe.TagId, patchArquivos.Inutilizacao_Numeracao_RetornoNFe, Tipo_Prefixo_Arquivo_NFE.inut_ret);
                }
            }
            catch (Exception ex)
            {
                // Failures from any step land here, including a bad enum code, a validation error
                // or a transport error. Only the message is kept.
                inutilNumNfe.xMotivo = ex.Message;
            }

            return inutilNumNfe;
        }

        /// <summary>
        /// Realiza o processamento do resultado do retorno da inutilização de numeração
        /// </summary>
        private void ProcessarRetorno(InutilizacaoNumeracaoNFe inutilNumNfe, XmlDocument xmlRetorno)
        {
            // Reads the first `cStat` and `xMotivo` elements in document order. A missing `cStat`
            // stays empty and falls into the rejection branch.
            string cStat = string.Empty;
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            string xMotivo = string.Empty;

            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            inutilNumNfe.cStat = cStat;
            inutilNumNfe.xMotivo = xMotivo;

            // Statuses 102, 206 and 563 are treated as accepted and also fill `nProt` and
            // `dhRecbto` when present. Any other status rewrites `xMotivo` as code and text, for
            // example "241 - X".
            if (cStat.Equals("102") || cStat.Equals("206") || cStat.Equals("563"))
            {
                if (xmlRetorno.GetElementsByTagName("nProt").Count > 0)
                {
                    inutilNumNfe.nProt = xmlRetorno.GetElementsByTagName("nProt")[0].InnerText;
                }

                if (xmlRetorno.GetElementsByTagName("dhRecbto").Count > 0)
                {
                    string strDhRecbto = xmlRetorno.GetElementsByTagName("dhRecbto")[0].InnerText;
                    // The receipt timestamp text is converted by `FormatHelper.DataHora`.
                    inutilNumNfe.dhRecbto = FormatHelper.DataHora(strDhRecbto);
                }
            }
            else
            {
                inutilNumNfe.xMotivo = $"{cStat} - {xMotivo}";
            }
        }

        /// <summary>
        /// The 4.00 builder fills `infInut` from the request, serializes it in the portalfiscal
        /// namespace, signs it, and places the result inside the template's `inutNFe` element.
        /// </summary>
        private XmlDocument GerarXml_4_00(InutilizacaoNumeracaoNFe inutilNumNfe, X509Certificate2 certificado, string url)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(SOAP_Envelopes.NFe_Inutilizacao_v4_00);

            Jalritor.NF_e.Schemas._4_00.leiauteInutNFe_v4_00.TInutNFe inu = new Jalritor.NF_e.Schemas._4_00.leiauteInutNFe_v4_00.TInutNFe();

            Jalritor.NF_e.Schemas._4_00.leiauteInutNFe_v4_00.TInutNFeInfInut infInut = inu.infInut = new Jalritor.NF_e.Schemas._4_00.leiauteInutNFe_v4_00.TInutNFeInfInut();

            // The state code selects the enum member by name; for example, 35 becomes "Item35".
            // Model and environment are chosen the same way below.
            string item = $"Item{inutilNumNfe.CodUf.ToString()}";

            infInut.cUF = (Jalritor.NF_e.Schemas._4_00.leiauteInutNFe_v4_00.TCodUfIBGE)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteInutNFe_v4_00.TCodUfIBGE), item);
            infInut.ano = inutilNumNfe.Ano.ToString();

            // The Id concatenates padded fields. For example, CodUf 35, Ano 21, Cnpj "123", Modelo
            // "55", Serie 1 and numbers 10 to 20 give "ID3521" + "00000000000123" + "55" + "001" +
            // "000000010" + "000000020". That value is also stored in `TagId` for file naming.
            string id = $"ID{inutilNumNfe.CodUf}{inutilNumNfe.Ano}{inutilNumNfe.Cnpj.PadLeft(14, '0')}{inutilNumNfe.Modelo}{inutilNumNfe.Serie.ToString().PadLeft(3, '0')}{inutilNumNfe.NumInicial.ToString().PadLeft(9, '0')}{inutilNumNfe.NumFinal.ToString().PadLeft(9, '0')}";
            infInut.Id = id;
            inutilNumNfe.TagId = id;

            infInut.CNPJ = inutilNumNfe.Cnpj.PadLeft(14, '0');

            string modelo = $"Item{inutilNumNfe.Modelo}";
            infInut.mod = (Jalritor.NF_e.Schemas._4_00.leiauteInutNFe_v4_00.TMod)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteInutNFe_v4_00.TMod), modelo);

            infInut.nNFFin = inutilNumNfe.NumFinal.ToString();
            infInut.nNFIni = inutilNumNfe.NumInicial.ToString();
            // Unlike in the Id, the series element is not padded, so Serie 1 is written as "1".
            infInut.serie = ConversorHelper.Int(inutilNumNfe.Serie).ToString();

            string tpAmb = $"Item{inutilNumNfe.Ambiente}";
            infInut.tpAmb = (Jalritor.NF_e.Schemas._4_00.leiauteInutNFe_v4_00.TAmb)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteInutNFe_v4_00.TAmb), tpAmb);

            // The justification passes through `RemoverCaracteresEspeciais` before being written.
            infInut.xJust = new CaracteresEspeciais().RemoverCaracteresEspeciais(inutilNumNfe.Justificativa);

            infInut.xServ = Jalritor.NF_e.Schemas._4_00.leiauteInutNFe_v4_00.TInutNFeInfInutXServ.INUTILIZAR;

            XmlDocument xmlInutNum = Serializacao.Serializar(inu, "http://www.portalfiscal.inf.br/nfe");
            // The signature is produced over `infInut` and then appended after it inside
            // `inutNFe`.
            XmlElement assinado = AssinarXML.AssinarXmlNfe(xmlInutNum, "infInut", certificado);

            // If the template lacks `inutNFe`, the indexer yields null and the template is
            // returned without the signed content.
            XmlNode element = doc.GetElementsByTagName("inutNFe")[0];
            if (element != null)
            {
                element.InnerXml = xmlInutNum.GetElementsByTagName("infInut")[0].OuterXml;
                element.InnerXml += assinado.OuterXml;
            }

            return doc;
        }

        /// <summary>
        /// Método utilizado para criar um Envelope SOAP de solicitação de Inutilização de Numeração de uma NF-e.
        /// </summary>      
        public XmlDocument CriarEnvelopeInutNum_4_00(XmlDocument xml, int codUF)
        {
            // An empty 4.00 envelope template throws before any document is built.
            if (SOAP_Envelopes.SOAP_Inutilizacao_v4_00.Length == 0)
                throw new Exception("O envelope SOAP da Inutilização de Numeração não foi localizado");

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(SOAP_Envelopes.SOAP_Inutilizacao_v4_00);

            if (doc.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode inner = doc.GetElementsByTagName("nfeDadosMsg")[0];
                // Removes the body document's first child, expected to be the XML declaration,
                // before copying the rest into `nfeDadosMsg`. This mutates the caller's document.
                xml.RemoveChild(xml.FirstChild);
                inner.InnerXml = xml.InnerXml;
            }

            return doc;
        }

        /// <summary>
        /// Método utilizado para criar um Envelope SOAP de solicitação de Inutilização de Numeração de uma NF-e.
        /// </summary>      
        public XmlDocument CriarEnvelopeInutNum(XmlDocument xml, int codUF)
        {
            // Builds the 3.10 envelope. State code 29 uses its own template; every other code uses
            // the standard one.
            if (SOAP_Envelopes.SOAP_Inut_Numeracao_v3_10.Length == 0)
                throw new Exception("O envelope SOAP da Inutilização de Numerção não foi localizado");

            XmlDocument doc = new XmlDocument();

            if (codUF == 29)
            {//Bahia (SEFAZ-BA)
                doc.LoadXml(SOAP_Envelopes.SOAP_Inut_Numeracao_v3_10_BA);
            }
            else
            {

                doc.LoadXml(SOAP_Envelopes.SOAP_Inut_Numeracao_v3_10);
            }

            // Header fields are filled only when the template contains them: `cUF` takes the state
            // code, and `versaoDados` is fixed at "3.10".
            if (doc.GetElementsByTagName("cUF").Count > 0)
            {
                XmlNode inner = doc.GetElementsByTagName("cUF")[0];
                inner.InnerText = codUF.ToString();
            }

            if (doc.GetElementsByTagName("versaoDados").Count > 0)
            {
                XmlNode inner = doc.GetElementsByTagName("versaoDados")[0];
                inner.InnerText = "3.10";
            }

            if (doc.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                XmlNode inner = doc.GetElementsByTagName("nfeDadosMsg")[0];
                // As in the 4.00 envelope, the body's first child is removed from the passed
                // document before its inner XML is copied.
                xml.RemoveChild(xml.FirstChild);
                inner.InnerXml = xml.InnerXml;
            }
            return doc;
        }

        /// <summary>
        /// Gera o XmlDocument de acordo com as informações passadas por parâmetro
        /// </summary>
        private XmlDocument GerarXml(InutilizacaoNumeracaoNFe inutilNumNfe, X509Certificate2 certificado, string url)
        {
            // Mirrors `GerarXml_4_00` step for step, but uses the 3.10 schema types and the
            // `NFE_Inutirilizacao` template.
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(SOAP_Envelopes.NFE_Inutirilizacao);

            Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10.TInutNFe inu = new Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10.TInutNFe();

            Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10.TInutNFeInfInut infInut = inu.infInut = new Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10.TInutNFeInfInut();

            string item = $"Item{inutilNumNfe.CodUf.ToString()}";

            infInut.cUF = (Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10.TCodUfIBGE)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10.TCodUfIBGE), item);
            infInut.ano = inutilNumNfe.Ano.ToString();

            string id = $"ID{inutilNumNfe.CodUf}{inutilNumNfe.Ano}{inutilNumNfe.Cnpj.PadLeft(14, '0')}{inutilNumNfe.Modelo}{inutilNumNfe.Serie.ToString().PadLeft(3, '0')}{inutilNumNfe.NumInicial.ToString().PadLeft(9, '0')}{inutilNumNfe.NumFinal.ToString().PadLeft(9, '0')}";
            infInut.Id = id;
            inutilNumNfe.TagId = id;

            infInut.CNPJ = inutilNumNfe.Cnpj.PadLeft(14, '0');

            string modelo = $"Item{inutilNumNfe.Modelo}";
            infInut.mod = (Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10.TMod)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10.TMod), modelo);

            infInut.nNFFin = inutilNumNfe.NumFinal.ToString();
            infInut.nNFIni = inutilNumNfe.NumInicial.ToString();
            infInut.serie = ConversorHelper.Int(inutilNumNfe.Serie).ToString();

            string tpAmb = $"Item{inutilNumNfe.Ambiente}";
            infInut.tpAmb = (Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10.TAmb)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10.TAmb), tpAmb);

            infInut.xJust = new CaracteresEspeciais().RemoverCaracteresEspeciais(inutilNumNfe.Justificativa);

            infInut.xServ = Jalritor.NF_e.Schemas.leiauteInutNFe_v3_10.TInutNFeInfInutXServ.INUTILIZAR;

            XmlDocument xmlInutNum = Serializacao.Serializar(inu, "http://www.portalfiscal.inf.br/nfe");
            XmlElement assinado = AssinarXML.AssinarXmlNfe(xmlInutNum, "infInut", certificado);
            
            // Without an `inutNFe` element in the template, the returned document carries no
            // request data.
            XmlNode element = doc.GetElementsByTagName("inutNFe")[0];
            if (element != null)
            {
                element.InnerXml = xmlInutNum.GetElementsByTagName("infInut")[0].OuterXml;
                element.InnerXml += assinado.OuterXml;
            }

            return doc;
        }
    }
}
