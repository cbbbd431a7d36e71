/*
 * Builds a single-RPS lot request for the Equiplano layout from a CAD_NFSe record, sends it, and
 * writes the outcome back onto the same record. Transmitir_NFSe drives the flow. GerarClasseLote
 * assembles the serializable object graph through builder methods that each attach their part
 * either to the lot or to rps[0]. The serialized XmlDocument is then cleaned, stripped of default
 * namespace declarations, signed, saved, validated and transmitted. ProcessaRetorno parses the
 * response string into protocol, lot, date, status and message fields, and may trigger a follow-up
 * lot query.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Equiplano_1_00.Schemas;
using Jalritor.NFS_e.Equiplano_1_00.Serializacao.EnviarLoteRpsEnvio;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Serialization;

using Evvavex.Util;

namespace Jalritor.NFS_e.Equiplano_1_00
{
    class TransmitirNFSe : Transmitir
    {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse) { }

        /// <summary>
        /// The order is fixed. Cleanup and namespace stripping happen before signing, so the signed
        /// "lote" element is exactly what is sent. The file is rewritten after signing and before
        /// validation runs.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // For example, NumeroNota "123" and CodEmpresas 4 give nfse_lote_123_4.xml in the
            // NFSe_Lote folder; the same path is overwritten by the signed version below.
            string filePathXml = System.IO.Path.Combine(path_Arquivos.NFSe_Lote, $"nfse_lote_{ nfse.NumeroNota }_{ nfse.CodEmpresas }.xml");

            var xml = XMLHelper.SalvaClasseDiscoSerializadaXml<EnviarLoteRpsEnvio>(filePathXml, GerarClasseLote(nfse));

            // The helper methods below change the document passed by ref; their return values are
            // ignored here.
            RemoveCaracteresEspeciais(ref xml);

            RemoveSchemasPadrao(ref xml);

            AssinaXMLEnvio(certificado, ref xml);

            xml.Save(filePathXml);

            ValidarXML(xml);

            // RetornoXML receives the signed request XML at this point, not the server response.
            nfse.RetornoXML = xml.InnerXml;

            var retornoTransmissao = this.Transmitir(certificado, xml);

            ProcessaRetorno(nfse, certificado, retornoTransmissao);
        }

        /// <summary>
        /// Situacao starts as Processado_Com_Erro, so every path that does not change it reports an
        /// error. An empty response, or one without the esEnviarLoteRpsResposta root, only sets a
        /// generic message. Otherwise protocol, lot and receipt date are copied when present, and
        /// then either the error list is handled or, when there is none, the lot is queried.
        /// </summary>
        private void ProcessaRetorno(CAD_NFSe nfse, X509Certificate2 certificado, string xmlRetorno)
        {
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;

            // Cleaning happens before the emptiness and root-name checks, so those checks see the
            // cleaned text.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            if (string.IsNullOrWhiteSpace(xmlRetorno) || !xmlRetorno.Contains("esEnviarLoteRpsResposta"))
            {
                nfse.SituacaoInfo = "Ocorreu um problema ao transmitir a NFS-e";
            }
            else
            {
                var xmlRetornoDoc = XMLHelper.CarregarXmlMemoria(xmlRetorno, false);

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "nrProtocolo"))
                {
                    nfse.NumeroProtocolo = XMLHelper.BuscaConteudoTag(xmlRetornoDoc, "nrProtocolo", 0);
                }
                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "nrLote"))
                {
                    nfse.NumeroLote = XMLHelper.BuscaConteudoTag(xmlRetornoDoc, "nrLote", 0);
                }
                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "dtRecebimento"))
                {
                    // Convert.ToDateTime parses with the current culture and throws
                    // FormatException if the tag text is not a recognisable date.
                    nfse.DataRecebimento = Convert.ToDateTime(XMLHelper.BuscaConteudoTag(xmlRetornoDoc, "dtRecebimento", 0));
                }

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "listaErros"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;

                    var mensagens = new Dictionary<string, string>();

                    // If listaErros exists but contains no erro element, SituacaoInfo keeps
                    // whatever value it had before.
                    if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoDoc, "erro"))
                    {
                        // These three variables are reused across iterations; every error node
                        // overwrites all of them.
                        string cdMensagem = string.Empty;
                        string dsMensagem = string.Empty;
                        string dsCorrecao = string.Empty;

                        foreach (var erroNode in xmlRetornoDoc.GetElementsByTagName("erro"))
                        {
                            // Each erro node is reloaded as its own document, so index 0 in the
                            // lookups below refers to that error's own children rather than to the
                            // first error in the whole response.
                            var erroDoc = XMLHelper.CarregarXmlMemoria(((XmlNode)erroNode).OuterXml, false);

                            cdMensagem = XMLHelper.BuscaConteudoTag(erroDoc, "cdMensagem", 0);
                            dsMensagem = XMLHelper.BuscaConteudoTag(erroDoc, "dsMensagem", 0);
                            dsCorrecao = XMLHelper.BuscaConteudoTag(erroDoc, "dsCorrecao", 0);

                            // When a code repeats, only its first message is kept, which also
                            // avoids the ArgumentException that Dictionary.Add would throw.
                            if (!mensagens.ContainsKey(cdMensagem))
                            {
                                mensagens.Add(cdMensagem, dsMensagem + " Correção: " + dsCorrecao);
                            }
                        }
                        
                        // Each entry becomes one line. For example, code "123" with dsMensagem "X"
                        // and dsCorrecao "Y" yields "123 | X Correção: Y".
                        nfse.SituacaoInfo = string.Join(Environment.NewLine, mensagens.Select(s => s.Key + " | " + s.Value));

                        // When code 8003 is among the errors, the joined messages are replaced,
                        // the record is marked as succeeded, and the lot is queried.
                        if (mensagens.ContainsKey("8003"))
                        {
                            nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                            new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                        }
                        else if (mensagens.ContainsKey("1001"))
                        {
                            // The exception leaves protocol, lot, date and the joined messages
                            // already written on nfse, with Situacao still Processado_Com_Erro.
                            throw new NFSeCustomException(string.Format(@"O serviço municipal requisitado não retornou a NFSe solicitada."));
                        }
                    }
                }
                else
                {
                    // With no error list, the record is marked Inconformidade with empty info
                    // before the lot query runs.
                    nfse.SituacaoInfo = "";
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }

        /// <summary>
        /// Only side effects matter here; the values returned by the builders are discarded.
        /// Gerar_Lista_tcRps must run before Gerar_Tomador, Gerar_Servico and Gerar_Retencoes,
        /// because those write into rps[0]. The array it returns is a new one, but it holds the
        /// same tcRps instance as listaRps, so those writes reach the lot.
        /// </summary>
        private EnviarLoteRpsEnvio GerarClasseLote(CAD_NFSe nfse)
        {
            var enviarLoteRps = new EnviarLoteRpsEnvio();

            var enviarLoteRpsEnvioLote = Gerar_LoteRps(enviarLoteRps, nfse);

            var prestador = Gerar_Prestador(enviarLoteRpsEnvioLote, nfse);

            var ListaTcRps = Gerar_Lista_tcRps(enviarLoteRpsEnvioLote, nfse);

            var tomador = Gerar_Tomador(ListaTcRps, nfse);

            var servico = Gerar_Servico(ListaTcRps, nfse);

            var retencoes = Gerar_Retencoes(ListaTcRps, nfse);

            return enviarLoteRps;
        }

        private Serializacao.EnviarLoteRpsEnvio.EnviarLoteRpsEnvioLote Gerar_LoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.lote = new Serializacao.EnviarLoteRpsEnvio.EnviarLoteRpsEnvioLote();

            // The lot number reuses the note number, and each lot carries exactly one RPS,
            // matching the single-element array built in Gerar_Lista_tcRps.
            enviarLoteRps.lote.nrLote = nfse.NumeroNota;
            enviarLoteRps.lote.qtRps = "1";
            enviarLoteRps.lote.nrVersaoXml = "1";

            return enviarLoteRps.lote;
        }

        private tcRps[] Gerar_Lista_tcRps(EnviarLoteRpsEnvioLote enviarLoteRpsEnvioLote, CAD_NFSe nfse)
        {
            tcRps tcRPS = new tcRps();

            // PadLeft(8) pads with spaces on the left, so "42" becomes six spaces followed by
            // "42"; values already 8 or more characters long are unchanged.
            tcRPS.nrRps = nfse.NumeroRPS.PadLeft(8);
            tcRPS.nrEmissorRps = nfse.SerieRPS;
            // The emission date is the moment the lot is built, not a date taken from the note.
            tcRPS.dtEmissaoRps = DateTime.Now;
            tcRPS.stRps = 1;
            tcRPS.tpTributacao = ConversorHelper.Int(nfse.Cod_TributacaoMunicipio);
            // A retained ISS above zero gives 1; zero or a negative value gives 2. The same
            // ISSQN_Retido value drives vlIss in Gerar_Retencoes.
            tcRPS.isIssRetido = nfse.ISSQN_Retido > 0 ? 1 : 2;

            enviarLoteRpsEnvioLote.listaRps = new tcRps[] { tcRPS };

            return new tcRps[] { tcRPS };
        }

        private tcServico[] Gerar_Servico(tcRps[] rps, CAD_NFSe nfse)
        {
            // Cod_Servico must contain a dot. "14.01" splits into item "14" and subitem "01"; with
            // "1.2.3" only the first two parts are used.
            if (!nfse.Cod_Servico.Contains('.')) { throw new NFSeCustomException("Lista de Serv.LC 116/03 no formado inválido. Exemplo: 00.00"); }
            string[] itemLista = nfse.Cod_Servico.Split('.');

            tcServico tcServico = new tcServico();

            tcServico.nrServicoItem = itemLista[0];
            tcServico.nrServicoSubItem = itemLista[1];
            tcServico.vlServico = nfse.Valor_Total_Servicos.Round(2);
            tcServico.vlAliquota = nfse.AliquotaISS.Round(2);
            tcServico.vlBaseCalculo = nfse.Base_Calculo.Round(2);
            tcServico.vlIssServico = nfse.ISSQN.Round(2);
            tcServico.dsDiscriminacaoServico = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // A deduction element is emitted only for a positive value, always with the same fixed
            // justification text.
            if (nfse.Outras_Deducoes > 0)
            {
                tcServico.deducao = new tcDeducao()
                {
                    vlDeducao = nfse.Outras_Deducoes.Round(2),
                    dsJustificativaDeducao = "Outras deduções."
                };
            }

            tcServico[] listaServicos = new tcServico[] { tcServico };

            // The RPS totals are set here rather than in Gerar_Lista_tcRps, so they exist only
            // after this builder runs.
            rps[0].listaServicos = listaServicos;
            rps[0].vlLiquidoRps = nfse.Valor_Total_Liquido.Round(2);
            rps[0].vlTotalRps = nfse.Valor_Total_Servicos.Round(2);

            return listaServicos;
        }

        /// <summary>
        /// Each tax is emitted only when its value is positive. The xxxSpecified flags tell
        /// XmlSerializer to write those optional elements, and a rate is written only together with
        /// its value. ISS has a value but no rate.
        /// </summary>
        private tcRetencoes Gerar_Retencoes(tcRps[] rps, CAD_NFSe nfse)
        {
            tcRetencoes retencoes = new tcRetencoes();

            if (nfse.Cofins > 0)
            {
                retencoes.vlCofins = nfse.Cofins.Round(2);
                retencoes.vlCofinsSpecified = true;

                retencoes.vlAliquotaCofins = nfse.AliquotaCofins.Round(2);
                retencoes.vlAliquotaCofinsSpecified = true;
            }
            if (nfse.CSLL > 0)
            {
                retencoes.vlCsll = nfse.CSLL.Round(2);
                retencoes.vlCsllSpecified = true;

                retencoes.vlAliquotaCsll = nfse.AliquotaCSLL.Round(2);
                retencoes.vlAliquotaCsllSpecified = true;
            }
            if (nfse.INSS > 0)
            {
                retencoes.vlInss = nfse.INSS.Round(2);
                retencoes.vlInssSpecified = true;

                retencoes.vlAliquotaInss = nfse.AliquotaINSS.Round(2);
                retencoes.vlAliquotaInssSpecified = true;
            }
            if (nfse.IRRF > 0)
            {
                retencoes.vlIrrf = nfse.IRRF.Round(2);
                retencoes.vlIrrfSpecified = true;

                retencoes.vlAliquotaIrrf = nfse.AliquotaIRRF.Round(2);
                retencoes.vlAliquotaIrrfSpecified = true;
            }
            if (nfse.PIS > 0)
            {
                retencoes.vlPis = nfse.PIS.Round(2);
                retencoes.vlPisSpecified = true;

                retencoes.vlAliquotaPis = nfse.AliquotaPIS.Round(2);
                retencoes.vlAliquotaPisSpecified = true;
            }
            if (nfse.ISSQN_Retido > 0)
            {
                retencoes.vlIss = nfse.ISSQN_Retido.Round(2);
                retencoes.vlIssSpecified = true;
            }

            rps[0].retencoes = retencoes;

            return retencoes;
        }

        private tcPrestador Gerar_Prestador(EnviarLoteRpsEnvioLote enviarLoteRpsEnvioLote, CAD_NFSe nfse)
        {
            var prestador = enviarLoteRpsEnvioLote.prestador = new tcPrestador();

            prestador.nrCnpj = nfse.Emi_CPF_CNPJ;
            prestador.nrInscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // The entity id comes from the service configuration held by the base class, not from
            // the note.
            prestador.idEntidade = _servicoNfse.UnidadeGestora;
            int isOptanteSimplesNacional = 2; // "2" para não optante ou "1" para optante;
            // A missing or non-numeric value falls back to 2; any integer that parses is passed
            // through unchanged, so "3" becomes 3.
            isOptanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out isOptanteSimplesNacional) ? isOptanteSimplesNacional : 2;
            prestador.isOptanteSimplesNacional = isOptanteSimplesNacional;

            return prestador;
        }

        private tcTomador Gerar_Tomador(tcRps[] rps, CAD_NFSe nfse)
        {
            tcTomador tomador = new tcTomador();

            // The document type is chosen by character count. "12345678901" (11) gives Item1,
            // while a formatted CPF such as "123.456.789-01" (14) gives Item2. A null Cli_CPF_CNPJ
            // makes Count() throw.
            tomador.documento = new tcDocumento()
            {
                nrDocumento = nfse.Cli_CPF_CNPJ,
                tpDocumento = nfse.Cli_CPF_CNPJ.Count() <= 11 ? TpDocumento.Item1 : TpDocumento.Item2,
                dsDocumentoEstrangeiro = ""
            };

            tomador.nmTomador = nfse.Cli_RazaoSocial;
            if (!String.IsNullOrEmpty(nfse.Cli_Inscricao_Estadual))
            {
                tomador.nrInscricaoEstadual = nfse.Cli_Inscricao_Estadual;
            }
            if (!String.IsNullOrEmpty(nfse.Cli_Inscricao_Municipal))
            {
                tomador.nrInscricaoEstadual = nfse.Cli_Inscricao_Municipal;
            }
            tomador.dsEndereco = nfse.Cli_Logradouro;
            tomador.nrEndereco = nfse.Cli_Numero;
            tomador.nmBairro = nfse.Cli_Bairro;
            tomador.nrCep = nfse.Cli_CEP;
            // These are parallel arrays for XmlSerializer's choice mapping. Element names pair
            // with Items by index, so the IBGE code must stay first and the state second.
            tomador.ItemsElementName = new ItemsChoiceType[] {
                ItemsChoiceType.nrCidadeIbge,
                ItemsChoiceType.nmUf
            };
            tomador.Items = new string[] {
                nfse.Cli_Cod_Municipio.ToString(),
                nfse.Cli_Estado
            };
            tomador.nmPais = "Brasil";

            if (!String.IsNullOrEmpty(nfse.Cli_Complemento))
            {
                tomador.dsComplemento = nfse.Cli_Complemento;
            }
            if (!String.IsNullOrEmpty(nfse.Cli_email))
            {
                tomador.dsEmail = nfse.Cli_email;
                // Only the first of several ';'-separated addresses is sent; "a@x;b@y" becomes
                // "a@x".
                if (nfse.Cli_email.Contains(';'))
                {
                    tomador.dsEmail = nfse.Cli_email.Split(';')[0];
                }
            }
            if (!String.IsNullOrEmpty(nfse.Cli_Telefone))
            {
                // Only parentheses, hyphens and underscores are removed; spaces stay, so "(11)
                // 9999-0000" becomes "11 99990000".
                tomador.nrTelefone = nfse.Cli_Telefone.Replace("(", string.Empty)
                                                      .Replace(")", string.Empty)
                                                      .Replace("-", string.Empty)
                                                      .Replace("_", string.Empty);
            }

            rps[0].tomador = tomador;

            return tomador;
        }

        private string Transmitir(X509Certificate2 certificado, XmlDocument xml)
        {
            // A new Transmissao is created per call with the instance's service configuration and
            // the given certificate.
            return new Transmissao(_servicoNfse, certificado).RecepcionarLoteRps(xml);
        }

        private XmlDocument RemoveCaracteresEspeciais(ref XmlDocument xml)
        {
            if (String.IsNullOrEmpty(xml.InnerXml)) return xml;

            // Index 1 is used because at this stage a node still precedes the root element; the
            // declaration is removed only later, in RemoveSchemasPadrao.
            Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xml.ChildNodes[1].ChildNodes);
            return xml;
        }

        private XmlDocument RemoveSchemasPadrao(ref XmlDocument xml)
        {
            if (String.IsNullOrEmpty(xml.InnerXml)) return xml;

            // Each assignment re-parses the whole document. Only these exact attribute spellings
            // are removed.
            xml.InnerXml = xml.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
            xml.InnerXml = xml.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
            xml.InnerXml = xml.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);

            return xml;
        }

        private XmlDocument AssinaXMLEnvio(X509Certificate2 certificado, ref XmlDocument xml)
        {
            if (String.IsNullOrEmpty(xml.InnerXml)) return xml;

            var assinarNfse = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);

            // Only the "lote" element is signed; where the signature is placed is decided inside
            // AssinarNFSe.
            var tagsParaAssinarNovoLayoutABRASF = new List<string>() { "lote" };

            return assinarNfse.Assinar(xml, tagsParaAssinarNovoLayoutABRASF, "");
        }

        private void ValidarXML(XmlDocument docXML)
        {
            var listaSchemas = new List<XMLHelper.SchemaXSD>();

            // The xmldsig schema is included because the document validated here already carries
            // the signature added in AssinaXMLEnvio.
            listaSchemas.Add(new XMLHelper.SchemaXSD() { NameSpace = "", Xsd = Rec_XSD.TiposEsnfs_v01 });
            listaSchemas.Add(new XMLHelper.SchemaXSD() { NameSpace = "", Xsd = Rec_XSD.esRecepcionarLoteRpsEnvio_v01 });
            listaSchemas.Add(new XMLHelper.SchemaXSD() { NameSpace = "", Xsd = Rec_XSD.xmldsig_core_schema_v01 });

            XMLHelper.ValidarXML(docXML, listaSchemas);
        }
    }
}
