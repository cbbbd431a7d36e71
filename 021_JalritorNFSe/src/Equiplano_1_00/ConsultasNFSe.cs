/*
 * Queries the Equiplano 1.00 service about a lot of RPS and about the NFS-e issued for one RPS,
 * and writes the results onto the CAD_NFSe instance. Both queries follow the same steps: build the
 * request object and serialize it to a file, replace special characters, strip the declaration and
 * xsd/xsi namespace attributes, sign one element, save, and send through Transmissao. A lot reply
 * that lists NFS-e, or that carries error code 8003, leads straight into the by-RPS query. So one
 * call to Consultar_LoteRPS can end with the NFS-e number, verification code and returned XML
 * stored on the note and on disk. Replies that match neither branch raise NFSeCustomException.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Equiplano_1_00.Serializacao.ConsultarLoteRpsEnvio;
using Jalritor.NFS_e.Equiplano_1_00.Serializacao.ConsultarNfsePorRpsEnvio;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.Equiplano_1_00
{
    /// <summary>
    /// Responsável por consultar uma situação do lote de RPS e uma NFS-e a partir do número de seu RPS.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        /// <summary>
        /// Construtor
        /// </summary>
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {

        }


        /// <summary>
        /// Retorna os lotes processados.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Example: note 42 of company 7 gives consulta_lote_rps42_7.xml, with no separator
            // before the number.
            string filePath = Path.Combine(path_Arquivos.NFSe_Consulta, $"consulta_lote_rps{nfse.NumeroNota}_{nfse.CodEmpresas}.xml");

            var xml = XMLHelper.SalvaClasseDiscoSerializadaXml(filePath, GerarClasseLoteRPS(nfse));

            RemoveCaracteresEspeciais(ref xml);
            // Both cleanup steps run before signing, because any change after the signature would
            // no longer match it.
            RemoveSchemasPadrao(ref xml);
            // The signed tag must be the element actually serialized. A blank protocol makes
            // GerarClasseLoteRPS emit nrLoteRps, otherwise nrProtocolo. Both places use the same
            // whitespace test.
            AssinaXMLEnvio(certificado, ref xml, string.IsNullOrWhiteSpace(nfse.NumeroProtocolo) ? "nrLoteRps" : "nrProtocolo");

            xml.Save(filePath);

            // The request file is not deleted here and stays in NFSe_Consulta.
            ProcessaRetornoLote(nfse, certificado, path_Arquivos, ConsultarLote(xml, certificado));
        }

        private ConsultarLoteRpsEnvio GerarClasseLoteRPS(CAD_NFSe nfse)
        {
            var consultarLoteRpsEnvio = new ConsultarLoteRpsEnvio();
            consultarLoteRpsEnvio.prestador = new tcIdentificacaoPrestadorLoteRps
            {
                idEntidade = _servicoNfse.UnidadeGestora,
                nrInscricaoMunicipal = nfse.Emi_Inscricao_Municipal,
                cnpj = nfse.Emi_CPF_CNPJ
            };

            // A protocol number takes precedence over the lot number. A whitespace-only protocol
            // counts as absent.
            if (!string.IsNullOrWhiteSpace(nfse.NumeroProtocolo))
            {
                consultarLoteRpsEnvio.ItemElementName = ItemChoiceType.nrProtocolo;
                consultarLoteRpsEnvio.Item = nfse.NumeroProtocolo;
            }
            else
            {
                consultarLoteRpsEnvio.ItemElementName = ItemChoiceType.nrLoteRps;
                consultarLoteRpsEnvio.Item = nfse.NumeroLote;
            }

            return consultarLoteRpsEnvio;
        }

        private string ConsultarLote(XmlDocument xmlDoc, X509Certificate2 certificado)
        {
            return new Transmissao(_servicoNfse, certificado).ConsultarLoteRps(xmlDoc);
        }

        private void ProcessaRetornoLote(CAD_NFSe nfse,
            X509Certificate2 certificado,
            Path_Arquivos path_Arquivos, string xmlRetorno)
        {
            // State is reset before parsing, so a listaErros reply with no erro elements ends as
            // Inconformidade with empty SituacaoInfo.
            nfse.SituacaoInfo = "";
            nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var xmlRetornoTratado = XMLHelper.CarregarXmlMemoria(xmlRetorno, false);

            if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "listaNfse"))
            {
                // The by-RPS query overwrites Situacao and SituacaoInfo with its own outcome.
                Consultar_NFSePorRPS(nfse, certificado, path_Arquivos);
            }
            else if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "listaErros"))
            {
                var retornoDicionario = new Dictionary<string, string>();

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "erro"))
                {
                    var codigo = string.Empty;
                    var descricao = string.Empty;

                    foreach (XmlNode x in xmlRetornoTratado.GetElementsByTagName("erro"))
                    {
                        var xDocElementos = XMLHelper.CarregarXmlMemoria(x.OuterXml, false);

                        codigo = XMLHelper.BuscaConteudoTag(xDocElementos, "cdMensagem", 0);
                        descricao = XMLHelper.BuscaConteudoTag(xDocElementos, "dsMensagem", 0);

                        if (!retornoDicionario.ContainsKey(codigo))
                        {
                            retornoDicionario.Add(codigo, descricao);
                        }
                    }

                    nfse.SituacaoInfo = string.Join(Environment.NewLine,
                        retornoDicionario.Select(s => s.Key + " | " + s.Value));

                    // Code 8003 among the errors is treated as success. The joined messages are
                    // replaced by a success text, and then the by-RPS query runs and sets the
                    // final state.
                    if (retornoDicionario.ContainsKey("8003"))
                    {
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        Consultar_NFSePorRPS(nfse, certificado, path_Arquivos);
                    }
                }
            }
            else
            {
                // Reached when the reply has neither listaNfse nor listaErros.
                throw new NFSeCustomException($"O serviço municipal requisitado não retornou a NFSe solicitada.");
            }
        }

        /// <summary>
        /// Retorna o número da NFSE a partir dos dados da Serie e Número do RPS.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Example: note 42 of company 7 gives consulta_nfse_por_rps_42_7.xml.
            string filePath = Path.Combine(path_Arquivos.NFSe_Consulta, $"consulta_nfse_por_rps_{nfse.NumeroNota}_{nfse.CodEmpresas}.xml");

            var xml = XMLHelper.SalvaClasseDiscoSerializadaXml(filePath, GerarClasseNfsePorRps(nfse));

            RemoveCaracteresEspeciais(ref xml);
            RemoveSchemasPadrao(ref xml);
            // Only the prestador element is signed for this query.
            AssinaXMLEnvio(certificado, ref xml, "prestador");

            xml.Save(filePath);

            ProcessaRetorno_NFSePorRPS(nfse, certificado, path_Arquivos, ConsultarNFSePorLote(xml, certificado));
        }

        private ConsultarNfsePorRpsEnvio GerarClasseNfsePorRps(CAD_NFSe nfse)
        {
            var consultarNfsePorRpsEnvio = new ConsultarNfsePorRpsEnvio();
            consultarNfsePorRpsEnvio.prestador = new tcIdentificacaoPrestadorNfseRps
            {
                idEntidade = _servicoNfse.UnidadeGestora,
                nrInscricaoMunicipal = nfse.Emi_Inscricao_Municipal,
                cnpj = nfse.Emi_CPF_CNPJ,
            };
            // The RPS is identified by SerieRPS sent as nrEmissorRps, together with NumeroRPS.
            consultarNfsePorRpsEnvio.rps = new tcIdentificacaoRps
            {
                nrEmissorRps = nfse.SerieRPS,
                nrRps = nfse.NumeroRPS
            };

            return consultarNfsePorRpsEnvio;
        }

        private string ConsultarNFSePorLote(XmlDocument xmlDoc, X509Certificate2 certificado)
        {
            var transmissao = new Transmissao(_servicoNfse, certificado);
            return transmissao.ConsultarNfsePorRps(xmlDoc);
        }

        private void ProcessaRetorno_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado,
            Path_Arquivos path_Arquivos, string xmlRetorno)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var xmlRetornoTratado = XMLHelper.CarregarXmlMemoria(xmlRetorno, false);

            nfse.SituacaoInfo = "";
            // This is the default outcome. It remains when the reply has listaErros without code
            // 1001.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;

            // Success branch: the whole cleaned reply is kept in RetornoXML.
            if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "nfse"))
            {
                nfse.SituacaoInfo = "4 - Processado com sucesso";
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.RetornoXML = xmlRetornoTratado.OuterXml;

                // Each field is overwritten only when its tag exists, otherwise the earlier value
                // on the note is kept.
                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "nrNfse"))
                {
                    nfse.NumeroNFSe = XMLHelper.BuscaConteudoTag(xmlRetornoTratado, "nrNfse", 0);
                }

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "nrRps"))
                {
                    nfse.NumeroRPS = XMLHelper.BuscaConteudoTag(xmlRetornoTratado, "nrRps", 0);
                }

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "cdAutenticacao"))
                {
                    nfse.Codigo_Verificacao = XMLHelper.BuscaConteudoTag(xmlRetornoTratado, "cdAutenticacao", 0);
                }


                if (nfse.RetornoXML != null)
                {
                    // The name uses NumeroNFSe after the update above. For example, nrNfse 123 for
                    // company 7 gives NFSe_123_7.xml in NFSe_Distribuicao.
                    string arquivoXML = System.IO.Path.Combine(path_Arquivos.NFSe_Distribuicao, $"NFSe_{nfse.NumeroNFSe}_{nfse.CodEmpresas}.xml");

                    XMLHelper.SalvarXml(nfse.RetornoXML, arquivoXML);
                }
                else
                {
                    throw new NFSeCustomException($"O serviço municipal requisitado não retornou a NFSe solicitada.");
                }

            }
            else if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "listaErros"))
            {
                var retornoDicionario = new Dictionary<string, string>();

                if (XMLHelper.VerificaExistenciaElementoTag(xmlRetornoTratado, "erro"))
                {
                    var codigo = string.Empty;
                    var descricao = string.Empty;
                    var correcao = string.Empty;

                    foreach (XmlNode x in xmlRetornoTratado.GetElementsByTagName("erro"))
                    {
                        var xDocElementos = XMLHelper.CarregarXmlMemoria(x.OuterXml, false);

                        codigo = XMLHelper.BuscaConteudoTag(xDocElementos, "cdMensagem", 0);
                        descricao = XMLHelper.BuscaConteudoTag(xDocElementos, "dsMensagem", 0);
                        correcao = XMLHelper.BuscaConteudoTag(xDocElementos, "dsCorrecao", 0);

                        if (!retornoDicionario.ContainsKey(codigo))
                        {
                            // Each value joins the description and the correction. For example,
                            // description d and correction c appear in SituacaoInfo as "code | d
                            // Correção: c". Only the first message per code is kept.
                            retornoDicionario.Add(codigo, descricao + " Correção: " + correcao);
                        }
                    }

                    nfse.SituacaoInfo = string.Join(Environment.NewLine, retornoDicionario.Select(s => s.Key + " | " + s.Value));

                    // Code 1001 throws, but SituacaoInfo already holds the joined messages at that
                    // point.
                    if (retornoDicionario.ContainsKey("1001"))
                    {
                        throw new NFSeCustomException($"O serviço municipal requisitado não retornou a NFSe solicitada.");
                    }
                }
            }
            else
            {
                // Reached when the reply has neither nfse nor listaErros. The message carries
                // NumeroNota and SerieRPS to identify the RPS.
                throw new NFSeCustomException($"O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {nfse.NumeroNota}, Série: {nfse.SerieRPS}. Contate o Suporte!");
            }
        }

        private XmlDocument RemoveCaracteresEspeciais(ref XmlDocument xml)
        {
            if (string.IsNullOrEmpty(xml.InnerXml)) return xml;

            // Assumes the XML declaration is child 0 and the root is child 1. That is why this
            // runs before RemoveSchemasPadrao strips the declaration.
            TextoHelper.SubstituiCaracteresHTML(xml.ChildNodes[1].ChildNodes);

            return xml;
        }

        private XmlDocument RemoveSchemasPadrao(ref XmlDocument xml)
        {
            if (string.IsNullOrEmpty(xml.InnerXml)) return xml;

            // Each assignment to InnerXml reparses the whole document. Only exact text matches are
            // removed, so a differently written declaration or attribute stays.
            xml.InnerXml = xml.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
            xml.InnerXml = xml.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
            xml.InnerXml = xml.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);

            return xml;
        }

        private XmlDocument AssinaXMLEnvio(X509Certificate2 certificado, ref XmlDocument xml, string tagAssinar)
        {
            if (string.IsNullOrEmpty(xml.InnerXml)) return xml;

            var assinatura = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps);
            var tags = new List<string>() { tagAssinar };

            // tagAssinar names the single element passed to the signer.
            return assinatura.Assinar(xml, tags, "");
        }

        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Checking the lot situation reuses the full lot query, so it can also trigger the
            // by-RPS query.
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
}
