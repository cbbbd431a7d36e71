/*
 * Builds, signs, validates, saves and transmits an NF-e correction-letter event (type 110110),
 * then records the outcome on the NFe entity. EnviarCartaCorrecao reads nfe.TransmitirNFe4_00 to
 * choose between the 4.00 and older generator and envelope builder. It validates the envelope,
 * saves it, transmits it and passes the reply to ProcessarRetorno, which writes cStat, Motivo,
 * Protocolo, DataHoraAutorizacao and Situacao onto the entity. Each generator fills a one-event
 * batch, serializes it, signs infEvento and appends the signature to the evento element. Each
 * envelope builder loads a SOAP template and copies the signed XML into nfeDadosMsg.
 */
using Jalritor.NF_e.Schemas.leiauteCCe_v1_00;
using Jalritor.NF_e.UtilNFe;
using Jalritor.Util;
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NF_e
{
    /// <summary>
    /// Holds no state; every result is written onto the Entidade.NFe instance passed in.
    /// </summary>
    public class CartaCorrecaoNFe
    {
        /// <summary>
        /// Does not rethrow: success or failure is read afterwards from nfe.cStat, nfe.Motivo,
        /// nfe.Situacao and nfe.Protocolo.
        /// </summary>
        public void EnviarCartaCorrecao(Entidade.NFe nfe, X509Certificate2 certificado, string textoCorrecao)
        {
            try
            {
                var targetUrl = WebServiceURL.DefineURLEvento(nfe, false);
                // Supplies the CartaCorrecao_Envio and CartaCorreca_Retorno folders used below,
                // rooted at nfe.Path_Salvar.
                Patch_Arquivos patch_arquivos = new Patch_Arquivos(null,nfe.Path_Salvar);
                XmlDocument xmlenvio, xmlEnvelope;

                if (!nfe.TransmitirNFe4_00)
                {
                    xmlenvio = GerarXml(nfe, certificado, textoCorrecao);
                    // The envelope builder removes the first child of xmlenvio, so xmlenvio is
                    // altered once this call returns.
                    xmlEnvelope = CriarEnvelopeCartaCorrecao(xmlenvio, nfe.Ide_CodUFEmitente.ToString());
                }
                else
                {
                    xmlenvio = GerarXml_4_00(nfe, certificado, textoCorrecao);
                    // Same as the older branch: xmlenvio loses its first child inside the builder.
                    xmlEnvelope = CriarEnvelopeCartaCorrecao_4_00(xmlenvio, nfe.Ide_CodUFEmitente.ToString());
                }



                UtilNFe.ValidarXml.ValidarXMLCartaCorrecao_4_00(xmlEnvelope);

                #region Salvar XML

                //Salva o Xml do Envelope 
                XmlHelper _xmlHelper = new XmlHelper();
                // The envelope is saved before transmission, so it is on disk even when the send
                // or the reply handling fails.
                _xmlHelper.SalvarXML(xmlEnvelope, nfe.Ide_ChaveAcessoNFe, patch_arquivos.CartaCorrecao_Envio, Tipo_Prefixo_Arquivo_NFE.cart_);
                #endregion

                Transmissao _transmissao = new Transmissao();
               var xmlretorno = _transmissao.TransmitirNFE(xmlEnvelope, certificado, targetUrl, null, nfe.TransmitirNFe4_00);
                // Sets Situacao and Motivo from the reply; Protocolo is set only for codes 128 or
                // 135.
                ProcessarRetorno(nfe, xmlEnvelope, xmlretorno);

                // Any non-empty Protocolo counts here, including one the entity already held
                // before this call, because ProcessarRetorno writes it only when it finds an nProt
                // element.
                if (!string.IsNullOrEmpty(nfe.Protocolo))
                {
                    #region Salvar Xml RetornoNFe


                    //Salva o Xml de Retorno
                    _xmlHelper.SalvarXML(xmlretorno, nfe.Ide_ChaveAcessoNFe, patch_arquivos.CartaCorreca_Retorno, Tipo_Prefixo_Arquivo_NFE.cart_ret_);

                    #endregion
                }
            }
            catch (Exception ex)
            {
                // Any failure, whether in validation, signing, transmission or parsing, is
                // reported through Motivo, with cStat cleared and Situacao set to rejected.
                nfe.cStat = string.Empty;
                nfe.Situacao = (int)Situacao.DenegadoOuRejeitado;
                nfe.Motivo = ex.Message;
            }

        }

        /// <summary>
        /// Reads the reply by tag name in document order. When a tag occurs more than once it takes
        /// the second occurrence. For example, cStat values "128" then "135" give codigo "135". A
        /// reply with no cStat leaves codigo empty, which falls into the rejected branch.
        /// </summary>
        private void ProcessarRetorno(Entidade.NFe nfe, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            //Trata o retorno do Sefaz.
            string codigo = string.Empty;
            if (xmlRetorno.GetElementsByTagName("cStat").Count > 1)
                codigo = xmlRetorno.GetElementsByTagName("cStat")[1].InnerText;
            else if (xmlRetorno.GetElementsByTagName("cStat").Count == 1)
                codigo = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            string motivo = string.Empty;
            if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 1)
                motivo = xmlRetorno.GetElementsByTagName("xMotivo")[1].InnerText;
            else if (xmlRetorno.GetElementsByTagName("xMotivo").Count == 1)
                motivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;


            // With code 577 and text X, Motivo becomes "577 - X"; with neither tag present it is "
            // - ".
            var Motivo = string.Format("{0} - {1}", codigo, motivo);
            nfe.cStat = codigo;
            // The 577/579 check that follows compares exact texts without accents, so the clock
            // and time-zone hint is appended only when the returned xMotivo matches character for
            // character.
            nfe.Motivo = Motivo;


            /*
             * 577 - Rejeição: A data do evento não pode ser menor que a data de emissão da NF-e
             * 579 - Rejeicao: A data do evento nao pode ser menor que a data de autorizacao para NF-e nao emitida em contingencia
            */
            if (nfe.Motivo.Contains("577 - Rejeicao: A data do evento nao pode ser menor que a data de emissao da NF-e")
                || nfe.Motivo.Contains("579 - Rejeicao: A data do evento nao pode ser menor que a data de autorizacao para NF-e nao emitida em contingencia"))
                nfe.Motivo += ". Verifique se o horário do servidor e fuso horário informado no cadastro da empresa estão corretos.";


            // Only these two codes mark the event as authorized; every other code, including an
            // empty one, is treated as rejected.
            if (codigo.Equals("128") || codigo.Equals("135"))
            {
                //Pega o número do protocolo de Autorização
                if (xmlRetorno.GetElementsByTagName("nProt").Count > 0)
                {
                    // Takes the first nProt in the reply, even when several are present.
                    nfe.Protocolo = xmlRetorno.GetElementsByTagName("nProt")[0].InnerText;
                }

                if (xmlRetorno.GetElementsByTagName("dhRegEvento").Count > 0)
                {
                    string dhRegEvento = xmlRetorno.GetElementsByTagName("dhRegEvento")[0].InnerText;
                    // FormatHelper.DataHora converts the registration timestamp before it is
                    // stored.
                    nfe.DataHoraAutorizacao = FormatHelper.DataHora(dhRegEvento);
                }

                nfe.Situacao = (int)Situacao.Autorizado;
            }
            else
            {
                // Protocolo and DataHoraAutorizacao are left untouched on this path.
                nfe.Situacao = (int)Situacao.DenegadoOuRejeitado;
            }
        }

        /// <summary>
        /// Requires a 44-character access key and a non-empty correction text, otherwise it throws.
        /// It also overwrites nfe.Id as a side effect.
        /// </summary>
        public XmlDocument GerarXml_4_00(Entidade.NFe nfe, X509Certificate2 certificado, string textoCorrecao)
        {


            if (nfe.Ide_ChaveAcessoNFe.Length != 44)
                throw new Exception("Chave de acesso inválida.");

            if (string.IsNullOrEmpty(textoCorrecao))
                throw new Exception("Não foi especificado uma correção para o evento.");

            var cartaCorrecao = new Schemas._4_00.leiauteCCe_v1_00.TEnvEvento();
            // The batch is always sent with idLote "0" and holds exactly one event.
            cartaCorrecao.idLote = "0";
            cartaCorrecao.versao = "1.00";

            cartaCorrecao.evento = new Schemas._4_00.leiauteCCe_v1_00.TEvento[1];
            var evento = new Schemas._4_00.leiauteCCe_v1_00.TEvento();

            evento.versao = "1.00";
            cartaCorrecao.evento[0] = evento;
            var infEvento = evento.infEvento = new Schemas._4_00.leiauteCCe_v1_00.TEventoInfEvento();

            //Valores para identificar o evento
            nfe.Id = $"ID{"110110"}{nfe.Ide_ChaveAcessoNFe}{nfe.NumeroSequenciaEvento.PadLeft(2, '0')}";
            // Id is "ID", then "110110", then the key, then the sequence left-padded to 2.
            // Sequence "1" gives a 54-character Id ending in "01"; PadLeft never truncates, so
            // "123" stays three digits.
            infEvento.Id = nfe.Id;
            infEvento.chNFe = nfe.Ide_ChaveAcessoNFe;
            infEvento.tpEvento = Schemas._4_00.leiauteCCe_v1_00.TEventoInfEventoTpEvento.Item110110; /* Carta de Correção */
            infEvento.verEvento = Schemas._4_00.leiauteCCe_v1_00.TEventoInfEventoVerEvento.Item100; /* 1.0.0 */
            // nSeqEvento gets the unpadded sequence, unlike the Id.
            infEvento.nSeqEvento = nfe.NumeroSequenciaEvento;

            //Fuso Horário do Webservice
            DateTime v = System.DateTime.Now;
            // Shifts local time by whole hours only when an offset is configured.
            if (nfe.FusoHorarioHorasVariacao != 0)
                v = v.AddHours(nfe.FusoHorarioHorasVariacao);
            // With FusoHorario "-03:00" this yields "yyyy-MM-ddTHH:mm:ss-03:00". The sign is
            // always written as minus because all dashes are stripped before one is prepended.
            infEvento.dhEvento = $"{v.ToString("yyyy-MM-ddTHH:mm:ss")}-{nfe.FusoHorario.Replace("-", string.Empty)}";


            var Emit_CNPJ = ConversorHelper.SomenteNumeros(nfe.Emit_CNPJ);
            var Emit_CPF = ConversorHelper.SomenteNumeros(nfe.Emit_CPF);
            var isCNPJ = Emit_CNPJ.Length > 0;
            // CNPJ wins whenever it has any digits; otherwise the CPF is padded to 11.
            var numero = isCNPJ ? Emit_CNPJ.PadLeft(14, '0') : Emit_CPF.PadLeft(11, '0');

            // Only a value of exactly 14 characters gets the CNPJ element; anything else is tagged
            // CPF.
            if (numero.Length == 14)
                infEvento.ItemElementName = Schemas._4_00.leiauteCCe_v1_00.ItemChoiceType.CNPJ;
            else
                infEvento.ItemElementName = Schemas._4_00.leiauteCCe_v1_00.ItemChoiceType.CPF;

            infEvento.Item = numero;

            //Autor do Evento
            var tpAmb = $"Item{nfe.Ide_Ambiente}";
            // Ide_Ambiente 2 becomes "Item2". A value with no matching enum member makes
            // Enum.Parse throw, which EnviarCartaCorrecao catches.
            infEvento.tpAmb = (Schemas._4_00.leiauteCCe_v1_00.TAmb)Enum.Parse(typeof(Schemas._4_00.leiauteCCe_v1_00.TAmb), tpAmb);
            var cOrgao = $"Item{nfe.Ide_CodUFEmitente}";
            // The emitter's UF code is mapped the same way, e.g. 35 becomes "Item35".
            infEvento.cOrgao = (Schemas._4_00.leiauteCCe_v1_00.TCOrgaoIBGE)Enum.Parse(typeof(Schemas._4_00.leiauteCCe_v1_00.TCOrgaoIBGE), cOrgao);

            //Campos do detalhe da carta de correção
            var detEvento = infEvento.detEvento = new Schemas._4_00.leiauteCCe_v1_00.TEventoInfEventoDetEvento();
            detEvento.descEvento = Schemas._4_00.leiauteCCe_v1_00.TEventoInfEventoDetEventoDescEvento.CartadeCorrecao;
            detEvento.versao = Schemas._4_00.leiauteCCe_v1_00.TEventoInfEventoDetEventoVersao.Item100;

            //Pega o texto de correção e remove os caracteres especiais
            CaracteresEspeciais caracteresEspeciais = new CaracteresEspeciais();
            // The text is stored only after RemoverCaracteresEspeciais has processed it.
            detEvento.xCorrecao = caracteresEspeciais.RemoverCaracteresEspeciais(textoCorrecao);

            //Texto Condição de Uso
            detEvento.xCondUso = Schemas._4_00.leiauteCCe_v1_00.TEventoInfEventoDetEventoXCondUso.ACartadeCorrecaoedisciplinadapeloparagrafo1oAdoart7odoConvenioSNde15dedezembrode1970epodeserutilizadapararegularizacaodeerroocorridonaemissaodedocumentofiscaldesdequeoerronaoestejarelacionadocomIasvariaveisquedeterminamovalordoimpostotaiscomobasedecalculoaliquotadiferencadeprecoquantidadevalordaoperacaooudaprestacaoIIacorrecaodedadoscadastraisqueimpliquemudancadoremetenteoudodestinatarioIIIadatadeemissaooudesaida;

            // Serialized under the NF-e namespace; the signature must be computed on this
            // serialized form.
            var xml = Serializacao.Serializar(cartaCorrecao, "http://www.portalfiscal.inf.br/nfe");

            //Onde vai a assinatura do XML

            //Recupera os dados do assinante
            System.Xml.XmlElement signatureElement = AssinarXML.AssinarXmlNfe(xml, "infEvento", certificado);

            //Recupera o node do evento para inserir o node com os dados da assinatura
            var node = xml.GetElementsByTagName("evento")[0];
            // If no evento element exists, the signature is silently not attached.
            if (node != null)
                node.AppendChild(signatureElement);

            var cXml = xml.InnerXml;
            // Rejects a document that serialized to empty markup.
            if (cXml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return xml;
        }

        /// <summary>
        /// Counts the template's characters through LINQ; an empty template throws before parsing.
        /// </summary>
        private XmlDocument CriarEnvelopeCartaCorrecao_4_00(XmlDocument xml, string codUF)
        {
            if (SOAP_Envelopes.SOAP_CartaCorrecao_4_00.Count() == 0)
                throw new Exception("O envelope SOAP da Carta de Correcao não foi localizado");

            var soap = new XmlDocument();
            soap.LoadXml(SOAP_Envelopes.SOAP_CartaCorrecao_4_00);

            //Noh nfeDadosMsg (Dados da mensagem)
            if (soap.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                var noNFeDadosMsg = soap.GetElementsByTagName("nfeDadosMsg")[0];
                // Modifies the caller's document by removing its first child node before copying
                // the rest into nfeDadosMsg. If the template has no nfeDadosMsg, the envelope is
                // returned without a payload.
                xml.RemoveChild(xml.FirstChild);
                noNFeDadosMsg.InnerXml = xml.InnerXml;
            }

            return soap;
        }

        /// <summary>
        /// Same flow and preconditions as GerarXml_4_00, but built on the older schema classes.
        /// </summary>
        public XmlDocument GerarXml(Entidade.NFe nfe, X509Certificate2 certificado, string textoCorrecao)
        {
            

            if (nfe.Ide_ChaveAcessoNFe.Length != 44)
                throw new Exception("Chave de acesso inválida.");

            if (string.IsNullOrEmpty(textoCorrecao))
                throw new Exception("Não foi especificado uma correção para o evento.");

            var cartaCorrecao = new TEnvEvento();
            cartaCorrecao.idLote = "0";
            cartaCorrecao.versao = "1.00";

            cartaCorrecao.evento = new TEvento[1];
            var evento = new TEvento();

            
            evento.versao = "1.00";
            cartaCorrecao.evento[0] = evento;
            var infEvento = evento.infEvento = new TEventoInfEvento();

            //Valores para identificar o evento
            nfe.Id = $"ID{"110110"}{nfe.Ide_ChaveAcessoNFe}{nfe.NumeroSequenciaEvento.PadLeft(2, '0')}";
            infEvento.Id = nfe.Id;
            infEvento.chNFe = nfe.Ide_ChaveAcessoNFe;
            infEvento.tpEvento = TEventoInfEventoTpEvento.Item110110; /* Carta de Correção */
            infEvento.verEvento = TEventoInfEventoVerEvento.Item100; /* 1.0.0 */
            infEvento.nSeqEvento = nfe.NumeroSequenciaEvento;

            //Fuso Horário do Webservice
            DateTime v = System.DateTime.Now;
            if (nfe.FusoHorarioHorasVariacao != 0)
                v = v.AddHours(nfe.FusoHorarioHorasVariacao);
            infEvento.dhEvento = $"{v.ToString("yyyy-MM-ddTHH:mm:ss")}-{nfe.FusoHorario.Replace("-",string.Empty)}";


            // Here the author is always tagged CNPJ.
            infEvento.ItemElementName = Schemas.leiauteCCe_v1_00.ItemChoiceType.CNPJ;
            // Emit_CNPJ is used as stored, with no digit stripping or padding.
            infEvento.Item = nfe.Emit_CNPJ;


            //Autor do Evento
            var tpAmb = $"Item{nfe.Ide_Ambiente}";
            infEvento.tpAmb = (Schemas.leiauteCCe_v1_00.TAmb)Enum.Parse(typeof(Schemas.leiauteCCe_v1_00.TAmb), tpAmb);
            var cOrgao = $"Item{nfe.Ide_CodUFEmitente}";
            infEvento.cOrgao = (Schemas.leiauteCCe_v1_00.TCOrgaoIBGE)Enum.Parse(typeof(Schemas.leiauteCCe_v1_00.TCOrgaoIBGE), cOrgao);

            //Campos do detalhe da carta de correção
            var detEvento = infEvento.detEvento = new TEventoInfEventoDetEvento();
            detEvento.descEvento = TEventoInfEventoDetEventoDescEvento.CartadeCorrecao;
            detEvento.versao = TEventoInfEventoDetEventoVersao.Item100;

            //Pega o texto de correção e remove os caracteres especiais
            CaracteresEspeciais caracteresEspeciais = new CaracteresEspeciais();
            detEvento.xCorrecao = caracteresEspeciais.RemoverCaracteresEspeciais(textoCorrecao);

            //Texto Condição de Uso
            detEvento.xCondUso =  Schemas.leiauteCCe_v1_00.TEventoInfEventoDetEventoXCondUso.ACartadeCorrecaoedisciplinadapeloparagrafo1oAdoart7odoConvenioSNde15dedezembrode1970epodeserutilizadapararegularizacaodeerroocorridonaemissaodedocumentofiscaldesdequeoerronaoestejarelacionadocomIasvariaveisquedeterminamovalordoimpostotaiscomobasedecalculoaliquotadiferencadeprecoquantidadevalordaoperacaooudaprestacaoIIacorrecaodedadoscadastraisqueimpliquemudancadoremetenteoudodestinatarioIIIadatadeemissaooudesaida;

            var xml = Serializacao.Serializar(cartaCorrecao, "http://www.portalfiscal.inf.br/nfe");

            //Onde vai a assinatura do XML

            //Recupera os dados do assinante
            System.Xml.XmlElement signatureElement = AssinarXML.AssinarXmlNfe(xml, "infEvento", certificado);

            //Recupera o node do evento para inserir o node com os dados da assinatura
            var node = xml.GetElementsByTagName("evento")[0];
            if (node != null)
                node.AppendChild(signatureElement);

            var cXml = xml.InnerXml;
            if (cXml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return xml;
        }

        /// <summary>
        /// Like the 4.00 builder, but it also writes codUF into the template's cUF element.
        /// </summary>
        private XmlDocument CriarEnvelopeCartaCorrecao(XmlDocument xml, string codUF)
        {
            if (SOAP_Envelopes.SOAP_CartaCorrecao.Count() == 0)
                throw new Exception("O envelope SOAP da Carta de Correcao não foi localizado");

            var soap = new XmlDocument();
            soap.LoadXml(SOAP_Envelopes.SOAP_CartaCorrecao);

            //Noh cUF (Código do Estado)
            if (soap.GetElementsByTagName("cUF").Count > 0)
            {
                var noCUF = soap.GetElementsByTagName("cUF")[0];
                // If the template has no cUF element, no state code is written.
                noCUF.InnerText = codUF;
            }

            //Noh nfeDadosMsg (Dados da mensagem)
            if (soap.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                var noNFeDadosMsg = soap.GetElementsByTagName("nfeDadosMsg")[0];
                // As in the 4.00 builder, this removes the first child node from the caller's
                // document.
                xml.RemoveChild(xml.FirstChild);
                noNFeDadosMsg.InnerXml = xml.InnerXml;
            }

            return soap;
        }
    }
}
