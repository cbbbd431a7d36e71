using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.Schemas.leiauteConfRecebto_v1_00;
using Jalritor.NF_e.UtilNFe;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using _4_00 = Jalritor.NF_e.Schemas._4_00.leiauteConfRecebto_v1_00;

namespace Jalritor.NF_e
{
    /// <summary>
    /// Responsável por fazer o manifesto do distinatário
    /// </summary>
    public class ManifestacaoDestinatario
    {
        /// <summary>
        /// Método para efetuar a Manifestação do Destinatraio
        /// </summary>
        /// <param name="nfe">Objeto da NFe</param>
        /// <param name="certificado">Certificado</param>
        /// <param name="tipoEvento">1 = Confirmação da Operação, 2 = Ciência da Emissão, 3 = Desconhecimento da Operação,
        /// 4 = Operação Não Realizada</param>
        /// <param name="motivoNaoRealizacaoOperacao">Caso o tipo de evento for o id:210240 - Operação não Realizada, o parâmetro será obrigatório e preenchido com o motivo da não realização da operação</param>
        public void Manifestar(NFe nfe, X509Certificate2 certificado, Tipo_Manifestacao_NFE tipoEvento, string motivoNaoRealizacaoOperacao = "")
        {
            try
            {
                // Emitter state codes in this list are replaced by 91 before the URL and the event
                // are built, so from here on the invoice's own Ide_CodUFEmitente is changed for
                // the caller as well.
                List<int> ufExcessao = new List<int>() { 43, 42, 53, 29, 51, 41, 26, 32, 22, 28, 35, 52, 31 };

                if (ufExcessao.Contains(nfe.Ide_CodUFEmitente))
                    nfe.Ide_CodUFEmitente = 91;

                // Called after the state code has been replaced, so the event URL is picked with
                // 91 for the listed states.
                string url = WebServiceURL.DefineURLEvento(nfe, true);

                XmlDocument xml;
                XmlDocument soap;

                if (!nfe.TransmitirNFe4_00)
                {
                    xml = GerarXml(nfe, certificado);
                    // Older layout: GerarXml always builds a Confirmação da Operação, so
                    // tipoEvento and motivoNaoRealizacaoOperacao are ignored on this path.
                    soap = CriarEnvelopeConfRecibto(xml, nfe.Ide_CodUFEmitente.ToString(), nfe.Ide_CodUFEmitente);
                }
                else
                {
                    //Gera a Confirmação do Recebimento
                    xml = GerarXml_4_00(nfe: nfe, certificado: certificado, tipoEvento: tipoEvento, motivoNaoRealizacaoOperacao: motivoNaoRealizacaoOperacao);
                    // The state code passed here is already the replaced one; this envelope
                    // builder does not use either code argument.
                    soap = CriarEnvelopeConfRecebimento_4_00(xml, nfe.Ide_CodUFEmitente.ToString(), nfe.Ide_CodUFEmitente);
                }

                //Valida o xml do envelope da nfe
                ValidarXml.ValidarXMLConfirmacaoRecebimento_v4_00(soap);

                //Envia o Xml
                XmlDocument documento = new Transmissao().TransmitirNFE(soap, certificado, url, proxy: null, 
                    TransmitirNFe4_00 : nfe.TransmitirNFe4_00);

                //Trata o retorno do envio da Manifestação para a nfe
                this.ProcessarRetorno(nfe, documento);
            }
            catch (Exception error)
            {
                // Any failure, including validation or transmission, ends here; only Motivo is
                // set, so cStat, Situacao and the protocol keep their previous values.
                nfe.Motivo = "Erro: Não foi possível realizar a busca do xml, " +
                    new NotaFiscalHelper().TrataErroExcecao(error.Message);
            }
        }

        /// <summary>
        /// Trata o retorno da Manifestação do Destinatário
        /// </summary>
        /// <param name="nfe">Objeto da NFe</param>
        /// <param name="xmlRetorno">xml de retorno do webservice</param>
        public void ProcessarRetorno(NFe nfe, XmlDocument xmlRetorno)
        {
            // Starts as rejection and only becomes 2 when the event itself was accepted with cStat
            // 135 or 573.
            int situacao = 3;    //Rejeicao
            string motivo = "";
            // Stays null unless the response carries an nProt inside infEvento, so a batch-level
            // rejection clears any protocol previously stored on the invoice.
            string cProt = null;
            string cStat = string.Empty;
            //Carrega os dados do xml de retorno
            XmlDocument xmlRetEnviConfReceb = new XmlDocument();
            // Event result present: the fields are read from the first infEvento, not from the
            // batch wrapper, whose own cStat would otherwise be picked up first.
            if (xmlRetorno.GetElementsByTagName("infEvento").Count > 0)
            {
                xmlRetEnviConfReceb.LoadXml(xmlRetorno.GetElementsByTagName("infEvento")[0].OuterXml);
                if (xmlRetEnviConfReceb.GetElementsByTagName("cStat").Count > 0)
                    cStat = xmlRetEnviConfReceb.GetElementsByTagName("cStat")[0].InnerText;
                // 135 and 573 are the only codes treated as a registered event; any other code
                // inside infEvento stays a rejection.
                if (cStat.Equals("135") || cStat.Equals("573")) //o Evento foi registrado mas está vinculado a NF-e denegada, O evento foi registrado e pode ser considerado para a NF-e
                    situacao = 2;
                
                string xMotivo = string.Empty;
                if (xmlRetEnviConfReceb.GetElementsByTagName("xMotivo").Count > 0)
                    xMotivo = xmlRetEnviConfReceb.GetElementsByTagName("xMotivo")[0].InnerText;

                if (xmlRetEnviConfReceb.GetElementsByTagName("nProt").Count > 0)
                    cProt = xmlRetEnviConfReceb.GetElementsByTagName("nProt")[0].InnerText;
                // Example: cStat "135" and xMotivo "Evento registrado" give "135 - Evento
                // registrado"; missing tags leave empty parts, as in " - ".
                motivo = string.Format("{0} - {1}", cStat, xMotivo);
            }
            else //O lote veio com erro
            {
                // No infEvento means the batch itself was refused, so the first cStat and xMotivo
                // anywhere in the response are used and no protocol is read.
                if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
                    cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

                string xMotivo = string.Empty;
                if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
                    xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;
                motivo = string.Format("{0} - {1}", cStat, xMotivo); //O lote não foi recebido pelo SEFAZ
            }
            //Atualiza os dados na nota fiscal
            nfe.cStat = cStat;
            // Always overwritten, so a rejection after an earlier success changes the invoice back
            // to 3.
            nfe.Situacao = situacao;
            nfe.Motivo = motivo;
            // Null here when no protocol came back, replacing any earlier value.
            nfe.ProtocoloConfRecebto = cProt;
        }


        /// <summary>
        /// Gera o Xml de Pedido de Manifestação do Destinatário
        /// </summary>
        /// <param name="nfe">Objeto da NFe</param>
        /// <param name="certificado">Certificado</param>
        /// <param name="motivoNaoRealizacaoOperacao">Caso o tipo de evento for o id:210240 - Operação não Realizada, o parâmetro será obrigatório e preenchido com o motivo da não realização da operação</param>
        /// <returns></returns>
        private XmlDocument GerarXml_4_00(NFe nfe, X509Certificate2 certificado, Tipo_Manifestacao_NFE tipoEvento, string motivoNaoRealizacaoOperacao = "")
        {
            //Identificador da TAG a ser assinada
            string IdMessage;

            //Obtém a chave da NFe
            string chaveNFe = nfe.Ide_ChaveAcessoNFe;

            //Obtém o item do Enumerador que contém o Código do Evento
            string codigoItemDoEnumerado = EnumHelper.RetornaIdDoEnumeradoInt(tipoEvento, typeof(Tipo_Manifestacao_NFE)).ToString();

            //******************************************************
            //Identificador da TAG a ser assinada
            IdMessage = "ID" + codigoItemDoEnumerado + chaveNFe + "01";

            //Declara a classe que representa o arquivo XML
            _4_00.TEnvEvento envEvento = new _4_00.TEnvEvento();

            envEvento.versao = "1.00";
            // A single event is sent per batch, so the batch id is fixed at "0" and the event
            // sequence at "1".
            envEvento.idLote = "0";

            envEvento.evento = new _4_00.TEvento[1];
            envEvento.evento[0] = new _4_00.TEvento();

            envEvento.evento[0].versao = "1.00";

            _4_00.TEventoInfEvento evento = envEvento.evento[0].infEvento = new _4_00.TEventoInfEvento();
            evento.detEvento = new _4_00.TEventoInfEventoDetEvento();

            //******************************************************
            switch (tipoEvento)
            {
                case Tipo_Manifestacao_NFE.ConfirmacaoDaOperacao:
                    evento.tpEvento = _4_00.TEventoInfEventoTpEvento.Item210200;
                    evento.detEvento.descEvento = _4_00.TEventoInfEventoDetEventoDescEvento.ConfirmacaodaOperacao;
                    break;
                case Tipo_Manifestacao_NFE.CienciaDaEmissao:
                    evento.tpEvento = _4_00.TEventoInfEventoTpEvento.Item210210;
                    evento.detEvento.descEvento = _4_00.TEventoInfEventoDetEventoDescEvento.CienciadaOperacao;
                    break;
                case Tipo_Manifestacao_NFE.DesconhecimentoDaOperacao:
                    evento.tpEvento = _4_00.TEventoInfEventoTpEvento.Item210220;
                    evento.detEvento.descEvento = _4_00.TEventoInfEventoDetEventoDescEvento.DesconhecimentodaOperacao;
                    break;
                case Tipo_Manifestacao_NFE.OperacaoNaoRealizada:
                    evento.tpEvento = _4_00.TEventoInfEventoTpEvento.Item210240;
                    evento.detEvento.descEvento = _4_00.TEventoInfEventoDetEventoDescEvento.OperacaonaoRealizada;
                    // Only this event type carries xJust; an empty reason is sent as given and is
                    // left for schema validation to reject.
                    evento.detEvento.xJust = motivoNaoRealizacaoOperacao;
                    break;
                // An unlisted type leaves tpEvento and descEvento at their defaults while the Id
                // still takes its code from the enum.
                default:
                    break;
            }

            // The Id is "ID" followed by the event code from the enum, the 44-digit access key and
            // "01"; the "01" matches nSeqEvento "1", and the signature references this Id, so both
            // must change together.
            evento.Id = IdMessage;
            evento.nSeqEvento = "1";
            string codido_orgao = string.Format("Item{0}", nfe.Ide_CodUFEmitente);
            // Enum.Parse throws when no schema item matches "Item" plus the state code, for
            // example "Item91"; the exception is caught in Manifestar.
            evento.cOrgao = (_4_00.TCOrgaoIBGE)Enum.Parse(typeof(_4_00.TCOrgaoIBGE), codido_orgao);

            string codAmbiente = string.Format("Item{0}", nfe.Ide_Ambiente);
            // Same rule for the environment: Ide_Ambiente must match an existing TAmb item.
            evento.tpAmb = (_4_00.TAmb)Enum.Parse(typeof(_4_00.TAmb), codAmbiente);

            // CNPJ takes precedence over CPF; if both are empty, no recipient identifier is set on
            // the event.
            if (!string.IsNullOrEmpty(nfe.Dest_CNPJ))
            {
                evento.ItemElementName = _4_00.ItemChoiceType.CNPJ;
                evento.Item = nfe.Dest_CNPJ;
            }
            else if (!string.IsNullOrEmpty(nfe.Dest_CPF))
            {
                evento.ItemElementName = _4_00.ItemChoiceType.CPF;
                evento.Item = nfe.Dest_CPF;
            }
            evento.chNFe = chaveNFe;

            DateTime datahoraEvento = DateTime.Now;
            // Local clock shifted by the configured hour difference, for example 14:00 with -1
            // gives 13:00.
            if (nfe.FusoHorarioHorasVariacao != 0)
                datahoraEvento = datahoraEvento.AddHours(nfe.FusoHorarioHorasVariacao);

            // The offset sign is always written as "-": FusoHorario "-03:00" gives
            // "2024-05-10T13:00:00-03:00", and a positive offset would also be written with a
            // minus.
            evento.dhEvento = string.Format("{0}-{1}",
                    datahoraEvento.ToString("yyyy-MM-ddTHH:mm:ss"), nfe.FusoHorario.Replace("-", string.Empty));

            evento.verEvento = "1.00";

            //Serializa o objeto para poder gerar o xml para assinar
            XmlDocument xmlDoc = Serializacao.Serializar(envEvento, @"http://www.portalfiscal.inf.br/nfe");

            //Assinar o XML
            XmlElement Signature = AssinarXML.AssinarXmlNfe(xmlDoc, "infEvento", certificado);

            // The signature is attached as a sibling of infEvento inside evento, as the event
            // layout expects.
            XmlNode eventoNode = xmlDoc.GetElementsByTagName("evento")[0];
            if (eventoNode != null)
                eventoNode.AppendChild(Signature);

            string xml = xmlDoc.InnerXml;
            if (xml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return xmlDoc;
        }

        /// <summary>
        /// Criar o envelope com o xml da requisição de Confirmação de Recebimento que será
        /// enviado para o SEFAZ
        /// </summary>
        /// <param name="xml">Xml do Cliente</param>
        /// <returns>Xml com o envelope que será enviado para o SEFAZ</returns>
        public XmlDocument CriarEnvelopeConfRecebimento_4_00(XmlDocument xml, string codUF, int CodUFEmitente)
        {
            // The envelope template must be present and non-empty before it is parsed.
            if (SOAP_Envelopes.SOAP_RecepcaoEvento_v4_00.Count() == 0)
                throw new Exception("O envelope SOAP de Recepção de Evento não foi localizado");

            //Abre o envelope no xml
            XmlDocument envelopeSoap = new XmlDocument();
            envelopeSoap.LoadXml(SOAP_Envelopes.SOAP_RecepcaoEvento_v4_00);

            if (envelopeSoap.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                // Only the first nfeDadosMsg is filled; without one, the unchanged template is
                // returned without the event.
                XmlNode nodeNfeDadosMsg = envelopeSoap.GetElementsByTagName("nfeDadosMsg")[0];

                //Retira a tag de cabeçalho do arquivo do Cliente se ela existir
                xml.RemoveChild(xml.FirstChild);

                //Adiciona o node nfeDadosMsg ao xml que será posteriormente enviado a receita dentro do Invoke
                nodeNfeDadosMsg.InnerXml = xml.InnerXml;
            }

            return envelopeSoap;
        }

        public XmlDocument CriarEnvelopeConfRecibto(XmlDocument xml, string codUF, int CodUFEmitente)
        {
            if (SOAP_Envelopes.SOAP_RecepcaoEvento.Count() == 0)
                throw new Exception("O envelope SOAP de Recepção de Evento de envio não foi localizado");

            //Abre o envelope no xml
            XmlDocument envelopeSoap = new XmlDocument();
            envelopeSoap.LoadXml(SOAP_Envelopes.SOAP_RecepcaoEvento);

            // Older envelope only: the header cUF is set to the state code after the replacement,
            // for example 91.
            if (envelopeSoap.GetElementsByTagName("cUF").Count > 0)
            {
                //Troca o valor de cUF do envelope para o código da Receita de Cada Estado
                XmlNode NodecUFOld = envelopeSoap.GetElementsByTagName("cUF")[0];
                NodecUFOld.InnerText = codUF;
            }

            if (envelopeSoap.GetElementsByTagName("nfeDadosMsg").Count > 0)
            {
                //Atributo que será alterado no cabeçalho do soap
                XmlNode nodeNfeDadosMsg = envelopeSoap.GetElementsByTagName("nfeDadosMsg")[0];
                //Retira a tag de cabeçalho do arquivo do Cliente se ela existir
                xml.RemoveChild(xml.FirstChild);
                //Adiciona o node nfeDadosMsg ao xml que será posteriormente enviado a receita dentro do Invoke
                nodeNfeDadosMsg.InnerXml = xml.InnerXml;
            }

            string strVersao = "1.00";
            // Only PR announces versaoDados 3.10 in this header; every other state keeps 1.00.
            switch ((Tipo_Cod_Estados_IBGE)CodUFEmitente)
            {
                case Tipo_Cod_Estados_IBGE.PR:
                    strVersao = "3.10";
                    break;
            }
            if (envelopeSoap.GetElementsByTagName("versaoDados").Count > 0)
            {
                //Atributo que será alterado no cabeçalho do soap
                XmlNode nodeversaoDados = envelopeSoap.GetElementsByTagName("versaoDados")[0];
                nodeversaoDados.InnerXml = strVersao;
            }

            return envelopeSoap;

        }

        /// <summary>
        /// Gera o Xml de Pedido de Manifestação do Destinatário
        /// </summary>
        /// <param name="nfe">Objeto da NFe</param>
        /// <param name="certificado">Certificado</param>
        /// <returns></returns>
        private XmlDocument GerarXml(NFe nfe, X509Certificate2 certificado)
        {
            //Identificador da TAG a ser assinada
            string IdMessage;

            //Obtém a chave da NFe
            string chaveNFe = nfe.Ide_ChaveAcessoNFe;

            //******************************************************
            //Identificador da TAG a ser assinada
            IdMessage = "ID" + "210200" + chaveNFe + "01";

            //Declara a classe que representa o arquivo XML
            TEnvEvento envEvento = new TEnvEvento();

            envEvento.versao = "1.00";
            envEvento.idLote = "0";

            envEvento.evento = new TEvento[1];
            envEvento.evento[0] = new TEvento();

            envEvento.evento[0].versao = "1.00";

            TEventoInfEvento evento = envEvento.evento[0].infEvento = new TEventoInfEvento();

            //******************************************************
            evento.Id = IdMessage;
            evento.tpEvento = TEventoInfEventoTpEvento.Item210200; //Confirmação da Operação
            evento.nSeqEvento = "1";
            string codido_orgao = string.Format("Item{0}", nfe.Ide_CodUFEmitente);
            evento.cOrgao = (TCOrgaoIBGE)Enum.Parse(typeof(TCOrgaoIBGE), codido_orgao);

            string codAmbiente = string.Format("Item{0}", nfe.Ide_Ambiente);
            evento.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), codAmbiente);

            if (!string.IsNullOrEmpty(nfe.Dest_CNPJ))
            {
                evento.ItemElementName = ItemChoiceType.CNPJ;
                evento.Item = nfe.Dest_CNPJ;
            }
            else if (!string.IsNullOrEmpty(nfe.Dest_CPF))
            {
                evento.ItemElementName = ItemChoiceType.CPF;
                evento.Item = nfe.Dest_CPF;
            }
            evento.chNFe = chaveNFe;

            DateTime datahoraEvento = DateTime.Now;
            if (nfe.FusoHorarioHorasVariacao != 0)
                datahoraEvento = datahoraEvento.AddHours(nfe.FusoHorarioHorasVariacao);

            evento.dhEvento = string.Format("{0}-{1}",
                    datahoraEvento.ToString("yyyy-MM-ddTHH:mm:ss"), nfe.FusoHorario.Replace("-", string.Empty));

            evento.verEvento = "1.00";
            evento.detEvento = new TEventoInfEventoDetEvento();
            evento.detEvento.descEvento = TEventoInfEventoDetEventoDescEvento.ConfirmacaodaOperacao;

            // Serialization, signing and attaching follow the same order and rules as the 4.00
            // version.
            XmlDocument xmlDoc = Serializacao.Serializar(envEvento, @"http://www.portalfiscal.inf.br/nfe");
            XmlElement Signature = AssinarXML.AssinarXmlNfe(xmlDoc, "infEvento", certificado);
            XmlNode eventoNode = xmlDoc.GetElementsByTagName("evento")[0];
            if (eventoNode != null)
                eventoNode.AppendChild(Signature);

            string xml = xmlDoc.InnerXml;
            if (xml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            return xmlDoc;
        }

    }
}
