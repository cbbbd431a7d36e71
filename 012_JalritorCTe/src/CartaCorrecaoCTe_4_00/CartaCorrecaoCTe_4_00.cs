/*
 * Sends a CT-e correction letter as event type 110110 and records the outcome on the
 * CteCorrectionLetter passed in. EnviarCartaCorrecao runs the sequence: GerarXml builds and signs
 * the event from the letter's fields and its list of corrections, and CriarEnvelopeCartaCorrecao
 * places it in the SOAP template. The envelope is then saved and transmitted, and ProcessarRetorno
 * sets cStat, Motivo and Situacao, plus Protocolo and DataHoraAutorizacao on success.
 * RetornaGrupos and RetornaCampos supply the group names and, for each group, the field names a
 * correction item can reference.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Linq.Expressions;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

using Evvavex.Util;

using Jalritor.CT_e.Entidade;
using Jalritor.CT_e.Schemas.CTe_4_00.eventoCTe_v4_00;
using Jalritor.CT_e.Schemas.CTe_4_00.evCCeCTe_v4_00;
using Jalritor.CT_e.UtilCTe;

namespace Jalritor.CT_e.CartaCorrecaoCTe_4_00
{
    public class CartaCorrecaoCTe_4_00
    {
        #region Envio Carta de Correção

        /// <summary>
        /// An error anywhere, such as a wrong-length key, an unmapped UF or environment code or a
        /// transport failure, ends up only as Motivo. Situacao is not touched in that case.
        /// </summary>
        public void EnviarCartaCorrecao(CteCorrectionLetter cteCC, X509Certificate2 certificado)
        {
            try
            {
                string urlWebService = WebServiceURL_4_00.DefineURLEvento(cteCC);

                // Folder paths are built from an empty base, not from a per-document folder.
                Patch_Arquivos patch = new Patch_Arquivos(null, "");

                XmlDocument xmlEvento = GerarXml(cteCC, certificado);
                XmlDocument xmlEnvio = CriarEnvelopeCartaCorrecao(xmlEvento, cteCC.Ide_CodUFEmitente.ToString());

                XmlHelper xmlHelper = new XmlHelper();

                //Salvar o arquivo na pasta temporária
                xmlHelper.SalvarXML(xmlEnvio, cteCC.Ide_ChaveAcessoCTe, patch.CartaCorrecao_Envio, Tipo_Prefixo_Arquivo_CTE.cart_);

                Transmissao transmissao = new Transmissao();
                XmlDocument xmlRetorno = transmissao.TransmitirCTE(xmlEnvio, certificado, urlWebService);

                //gravar o retorno do CCe
                ProcessarRetorno(cteCC, xmlEnvio, xmlRetorno);

                // The reply is saved (key + "-cart" + ".xml") only when Protocolo holds a value
                // after ProcessarRetorno.
                if (!string.IsNullOrEmpty(cteCC.Protocolo))
                {
                    //Salvar o arquivo na pasta temporária
                    xmlHelper.SalvarXML(xmlRetorno, cteCC.Ide_ChaveAcessoCTe, patch.CartaCorreca_Retorno, Tipo_Prefixo_Arquivo_CTE.cart_ret_);
                }
            }
            catch (Exception ex)
            {
                //salvar o motivo da exceção
                cteCC.Motivo = ex.Message;
            }
        }

        /// <summary>
        /// Takes the first cStat and xMotivo in document order anywhere in the reply, not inside a
        /// particular element. Codes 128 and 135 count as success and give Situacao 2 (Autorizado).
        /// Any other code gives 3, including the empty code left when cStat is missing. For
        /// example, "135" sets Motivo to "135 - " followed by xMotivo.
        /// </summary>
        private void ProcessarRetorno(CteCorrectionLetter cteCC, XmlDocument xmlEnvio, XmlDocument xmlRetorno)
        {
            //Processar Retorno
            String cStat = string.Empty;
            XmlNodeList R = xmlRetorno.GetElementsByTagName("cStat");
            if (R.Count > 0) cStat = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

            String xMotivo = string.Empty;
            R = xmlRetorno.GetElementsByTagName("xMotivo");
            if (R.Count > 0) xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;

            String Motivo = string.Format("{0} - {1}", cStat, xMotivo);

            cteCC.cStat = cStat;
            cteCC.Motivo = Motivo;

            if (cStat.Equals("128") || cStat.Equals("135"))
            {
                //Lote de Evento Processado com Sucesso
                R = xmlRetorno.GetElementsByTagName("nProt");
                if (R.Count > 0)
                {
                    // Assigned only when nProt exists, so a success reply without it leaves any
                    // earlier Protocolo in place, and the reply is then still saved.
                    cteCC.Protocolo = xmlRetorno.GetElementsByTagName("nProt")[0].InnerText;
                }

                R = xmlRetorno.GetElementsByTagName("dhRegEvento");

                if (R.Count > 0)
                {
                    String DataHoraAutorizacao = xmlRetorno.GetElementsByTagName("dhRegEvento")[0].InnerText;
                    // The registration timestamp is reformatted through FormatHelper rather than
                    // stored as received.
                    cteCC.DataHoraAutorizacao = FormatHelper.DataHora(DataHoraAutorizacao, FormatHelper.FormatHoraMinuto.Normal);
                }

                cteCC.Situacao = (int)SituacaoCTe.Autorizado;
            }
            else
            {
                cteCC.Situacao = (int)SituacaoCTe.Erro;
            }
        }

        /// <summary>
        /// An empty template string throws. The event document then loses its first child, which is
        /// expected to be a droppable node such as the declaration. The rest becomes the content of
        /// cteDadosMsg, and the caller's document is changed in place.
        /// </summary>
        private XmlDocument CriarEnvelopeCartaCorrecao(XmlDocument xml, string codUF)
        {
            if (SOAP_Envelopes.CTeRecepcaoEventoV4.Count() == 0)
                throw new Exception("O envelope SOAP da Carta de Correcao não foi localizado");

            XmlDocument xmlSoapRecepcaoEventoV4 = new XmlDocument();
            xmlSoapRecepcaoEventoV4.LoadXml(SOAP_Envelopes.CTeRecepcaoEventoV4);

            if (xmlSoapRecepcaoEventoV4.GetElementsByTagName("cteDadosMsg").Count > 0)
            {
                XmlNode cteDadosMsg = xmlSoapRecepcaoEventoV4.GetElementsByTagName("cteDadosMsg")[0];
                xml.RemoveChild(xml.FirstChild);
                cteDadosMsg.InnerXml = xml.InnerXml;
            }

            return xmlSoapRecepcaoEventoV4;
        }

        /// <summary>
        /// Follows the cancellation event's rules for key length, Id layout, UF and environment
        /// mapping and emitter choice. The differences are type 110110 and the Id also being copied
        /// to cteCC.Id, so the letter keeps the event identifier.
        /// </summary>
        public XmlDocument GerarXml(CteCorrectionLetter cteCC, X509Certificate2 certificado)
        {
            if (cteCC.Ide_ChaveAcessoCTe.Length != 44) throw new Exception("Chave de acesso inválida.");

            #region evento

            TEvento evento = new TEvento();
            evento.versao = "4.00";

            #region infEvento

            TEventoInfEvento infEvento = evento.infEvento = new TEventoInfEvento();
            // With sequence "2" the Id is "ID110110" + key + "002", while nSeqEvento keeps "2".
            string Id = string.Format("ID{0}{1}{2}", "110110", cteCC.Ide_ChaveAcessoCTe, cteCC.NumeroSequenciaEvento.PadLeft(3, '0'));
            cteCC.Id = Id;
            infEvento.Id = Id;
            // For example, UF 43 becomes "Item43". A code without a matching member throws from
            // Enum.Parse and is reported through Motivo.
            string cOrgaoIBGE = string.Format("Item{0}", cteCC.Ide_CodUFEmitente);
            infEvento.cOrgao = (TCOrgaoIBGE)Enum.Parse(typeof(TCOrgaoIBGE), cOrgaoIBGE);

            string tpAmbiente = string.Format("Item{0}", cteCC.Ide_Ambiente);
            infEvento.tpAmb = (TAmb)Enum.Parse(typeof(TAmb), tpAmbiente);

            // This first assignment is always overwritten by one of the two branches below. CNPJ
            // is padded to 14 digits; CPF is padded to 11 and throws if null.
            infEvento.Item = cteCC.Emit_CNPJ;
            if (!string.IsNullOrEmpty(cteCC.Emit_CNPJ))
            {
                infEvento.Item = cteCC.Emit_CNPJ.ToString().PadLeft(14, '0');
                infEvento.ItemElementName = ItemChoiceType.CNPJ;
            }
            else
            {
                infEvento.Item = cteCC.Emit_CPF.ToString().PadLeft(11, '0');
                infEvento.ItemElementName = ItemChoiceType.CPF;
            }

            infEvento.chCTe = cteCC.Ide_ChaveAcessoCTe;

            // FusoHorario is appended exactly as stored, so it must carry its own sign, as in
            // "-03:00". No minus is added here, unlike the cancellation event.
            string dhEvento = string.Format("{0}{1}", DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss"), cteCC.FusoHorario);
            infEvento.dhEvento = dhEvento;

            infEvento.tpEvento = "110110";
            infEvento.nSeqEvento = cteCC.NumeroSequenciaEvento;

            #endregion

            #region detEvento

            TEventoInfEventoDetEvento detEvento = infEvento.detEvento = new TEventoInfEventoDetEvento();
            detEvento.versaoEvento = "4.00";

            #region Carta de Correção Eletrônica

            evCCeCTe evCCeCTe = new evCCeCTe();

            evCCeCTe.descEvento = evCCeCTeDescEvento.CartadeCorrecao;

            // The conditions-of-use text is a fixed enum member, not taken from the letter.
            evCCeCTe.xCondUso = evCCeCTeXCondUso.ACartadeCorrecaoedisciplinadapeloArt58BdoCONVENIOSINIEF0689FicapermitidaautilizacaodecartadecorrecaopararegularizacaodeerroocorridonaemissaodedocumentosfiscaisrelativosaprestacaodeservicodetransportedesdequeoerronaoestejarelacionadocomIasvariaveisquedeterminamovalordoimpostotaiscomobasedecalculoaliquotadiferencadeprecoquantidadevalordaprestacaoIIacorrecaodedadoscadastraisqueimpliquemudancadoemitentetomadorremetenteoudodestinatarioIIIadatadeemissaooudesaida;

            // Each correction item becomes one infCorrecao entry, in list order.
            evCCeCTe.infCorrecao = CriarTag_evCCeCTeInfCorrecao(cteCC.ListaCCeInfCorrecao);

            #endregion

            XmlDocument xmlEvCCeCTe = Serializacao.Serializar(evCCeCTe, "http://www.portalfiscal.inf.br/cte");
            // The serialized correction element is handed over as an XmlElement through Any, so
            // the event serializer writes it inside detEvento. Only the root element is passed, so
            // the declaration needs no separate removal.
            detEvento.Any = xmlEvCCeCTe.DocumentElement;

            #endregion

            #endregion

            #region Gera XML

            XmlDocument Xdoc = Serializacao.Serializar(evento, "http://www.portalfiscal.inf.br/cte");
            // infEvento is signed after detEvento is populated, so the signature covers the
            // corrections. The signature is appended to eventoCTe and is left unattached if that
            // element is missing.
            XmlElement Xnode = AssinarXML.AssinarXmlCte(Xdoc, "infEvento", certificado);

            XmlNode evCC = Xdoc.GetElementsByTagName("eventoCTe")[0];

            if (evCC != null)
                evCC.AppendChild(Xnode);

            string strXml = Xdoc.InnerXml;

            if (strXml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

            #endregion

            return Xdoc;
        }

        /// <summary>
        /// A null list throws on Count, and an empty one yields an empty array. nroItemAlterado is
        /// set only when the text is present and converts to a number above zero, so "0" or an
        /// empty value leaves it unset.
        /// </summary>
        private evCCeCTeInfCorrecao[] CriarTag_evCCeCTeInfCorrecao(Collection<CteCorrectionLetterInfo> listaCCeInfCorrecao)
        {
            IList<evCCeCTeInfCorrecao> eventos = new List<evCCeCTeInfCorrecao>();
            if (listaCCeInfCorrecao.Count > 0)
            {
                foreach (CteCorrectionLetterInfo item in listaCCeInfCorrecao)
                {
                    evCCeCTeInfCorrecao evCCeCTeInfCorrecao = new evCCeCTeInfCorrecao();
                    evCCeCTeInfCorrecao.grupoAlterado = item.GrupoAlterado;
                    evCCeCTeInfCorrecao.campoAlterado = item.CampoAlterado;
                    evCCeCTeInfCorrecao.valorAlterado = item.ValorAlterado;
                    if (string.IsNullOrEmpty(item.NumeroItemAlterado) == false)
                        if (ConversorHelper.Int(item.NumeroItemAlterado) > 0) evCCeCTeInfCorrecao.nroItemAlterado = item.NumeroItemAlterado;
                    eventos.Add(evCCeCTeInfCorrecao);
                }
            }

            return eventos.ToArray();
        }

        /// <summary>
        /// Returns the CTeCCeGrupos enum as a dictionary built by EnumHelper, the same form
        /// RetornaCampos returns for fields.
        /// </summary>
        public IDictionary<String, String> RetornaGrupos()
        {
            return EnumHelper.RetornaListaDoEnumerado<CTeCCeGrupos>(true);
        }

        /// <summary>
        /// Each group maps to the enum listing its fields. A group without a case returns the empty
        /// dictionary created above, never null.
        /// </summary>
        public IDictionary<String, String> RetornaCampos(CTeCCeGrupos grupo)
        {
            IDictionary<String, String> campos = new Dictionary<String, String>();

            switch (grupo)
            {
                case CTeCCeGrupos.ide:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposIde>(true);
                    break;
                case CTeCCeGrupos.toma4:
                    campos = EnumHelper.RetornaListaDoEnumerado<CorrectionTakerFields>(true);
                    break;
                case CTeCCeGrupos.enderToma:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposEnderToma>(true);
                    break;
                case CTeCCeGrupos.emit:
                    campos = EnumHelper.RetornaListaDoEnumerado<CorrectionIssuerFields>(true);
                    break;
                case CTeCCeGrupos.enderEmit:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposEnderEmit>(true);
                    break;
                case CTeCCeGrupos.rem:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposRem>(true);
                    break;
                case CTeCCeGrupos.enderReme:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposEnderReme>(true);
                    break;
                case CTeCCeGrupos.locColeta:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposLocColeta>(true);
                    break;
                case CTeCCeGrupos.exped:
                    campos = EnumHelper.RetornaListaDoEnumerado<CorrectionShipperFields>(true);
                    break;
                case CTeCCeGrupos.enderExped:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposEnderExped>(true);
                    break;
                case CTeCCeGrupos.receb:
                    campos = EnumHelper.RetornaListaDoEnumerado<CorrectionConsigneeFields>(true);
                    break;
                case CTeCCeGrupos.enderReceb:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposEnderReceb>(true);
                    break;
                case CTeCCeGrupos.dest:
                    campos = EnumHelper.RetornaListaDoEnumerado<CorrectionRecipientFields>(true);
                    break;
                case CTeCCeGrupos.enderDest:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposEnderDest>(true);
                    break;
                case CTeCCeGrupos.vPrest:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposVPrest>(true);
                    break;
                case CTeCCeGrupos.Comp:
                    campos = EnumHelper.RetornaListaDoEnumerado<CorrectionComponentFields>(true);
                    break;
                case CTeCCeGrupos.infCarga:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposInfCarga>(true);
                    break;
                case CTeCCeGrupos.infQ:
                    campos = EnumHelper.RetornaListaDoEnumerado<CorrectionCargoQuantityFields>(true);
                    break;
                case CTeCCeGrupos.infNF:
                    campos = EnumHelper.RetornaListaDoEnumerado<CorrectionInvoiceFields>(true);
                    break;
                case CTeCCeGrupos.infNFe:
                    campos = EnumHelper.RetornaListaDoEnumerado<CorrectionElectronicInvoiceFields>(true);
                    break;
                case CTeCCeGrupos.seg:
                    campos = EnumHelper.RetornaListaDoEnumerado<CTeCCeCamposSeg>(true);
                    break;
                case CTeCCeGrupos.moto:
                    campos = EnumHelper.RetornaListaDoEnumerado<CorrectionDriverFields>(true);
                    break;
            }

            return campos;
        }

        #endregion
    }
}
