/*
 * Queries a municipal NFSe service for the status of a submitted lot (by protocol) or for the
 * invoice issued from a given receipt (by number, series and type), and writes the outcome back
 * onto the shared Nfse record. Both entry points follow the same order: build the request object,
 * serialize it, clean the XML, sign it, save the request to disk, transmit it through Transmissao
 * and interpret the response. Signing deserializes the signed XML back into the request fields, so
 * the object sent is the signed one whenever that round trip succeeds. Some responses trigger a
 * follow-up query through ConsultaNFSe, and some message codes raise NFSeCustomException.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Evvavex.Serialization.Xml;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_IMA_2_03;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.IMA_2_03
{
    internal sealed class ConsultasNFSe : ConsultasV2
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNfse, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos) : base(servicoNfse, nfse, certificado, path_Arquivos)
        {
        }
        /// <summary>
        /// Hold the request built for each query, replaced by the signed version after
        /// AssinarClasseComXml and later read by SalvarXMLEnvioPrefeitura and the transmission
        /// call.
        /// </summary>
        private ConsultarLoteRpsConsultarLoteRpsEnvio _consultarLoteRpsEnvio;
        private ConsultarNfsePorRpsConsultarNfseRpsEnvio _consultarNfseRpsEnvio;

        internal override void Consultar_LoteRPS()
        {
            _consultarLoteRpsEnvio = MontaDadosConsultaLoteEnvio();
            var xml = Evvavex.Serialization.Xml.XmlHelper.Serialize(_consultarLoteRpsEnvio);
            // An empty serialization skips the whole exchange and marks the record as
            // nonconforming instead.
            if (!string.IsNullOrWhiteSpace(xml.OuterXml))
            {
                // Works on the document's second top-level node, which is the root element when a
                // declaration comes first; it runs before RemoveSchemasPadrao strips that
                // declaration, after which index 1 would no longer be the root.
                xml.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                RemoveSchemasPadrao(xml);
                AssinarClasseComXml(xml, TipoServicoNFSe.Servico_consultar_lote_rps);
                SalvarXMLEnvioPrefeitura(xml, TipoServicoNFSe.Servico_consultar_lote_rps);
                // Reads the field instead of the local XML, so the signed object is sent when
                // AssinarClasseComXml managed to deserialize it; otherwise the unsigned request
                // from MontaDadosConsultaLoteEnvio is sent.
                var consultarLoteRpsResposta = TransmitirConsultaLote(_consultarLoteRpsEnvio);
                ProcessarConsultaLoteRetornoPrefeitura(consultarLoteRpsResposta);
            }
            else
            {
                Nfse.SituacaoInfo = "Ocorre um erro ao processar a NFSe.";
                Nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
            }
        }

        private ConsultarLoteRpsConsultarLoteRpsEnvio MontaDadosConsultaLoteEnvio()
        {
            var model = new ConsultarLoteRpsConsultarLoteRpsEnvio();
            model.Prestador = new tcIdentificacaoPrestador();
            // Eleven characters or fewer is treated as a CPF and anything longer as a CNPJ, e.g.
            // an 11-digit value fills Cpf and a 14-digit value fills Cnpj.
            model.Prestador.CpfCnpj = Nfse.Emi_CPF_CNPJ.Length <= 11 ? new tcCpfCnpj() { Cpf = Nfse.Emi_CPF_CNPJ } :
                new tcCpfCnpj() { Cnpj = Nfse.Emi_CPF_CNPJ };
            model.Prestador.InscricaoMunicipal = Nfse.Emi_Inscricao_Municipal;
            model.Protocolo = Nfse.NumeroProtocolo;
            return model;
        }

        private ConsultarLoteRpsResponseConsultarLoteRpsResposta TransmitirConsultaLote(ConsultarLoteRpsConsultarLoteRpsEnvio consultarLoteRpsEnvio)
        {
            // A new Transmissao is created for each call, carrying the service URLs and the client
            // certificate.
            var transmissao = new Transmissao(ServicoNfse, Certificado);
            return transmissao.ConsultarLoteRps(consultarLoteRpsEnvio);
        }

        private void ProcessarConsultaLoteRetornoPrefeitura(ConsultarLoteRpsResponseConsultarLoteRpsResposta consultarLoteRpsResposta)
        {
            // A status of zero or less leaves the record untouched.
            if (consultarLoteRpsResposta.Situacao > 0)
            {
                switch (consultarLoteRpsResposta.Situacao)
                {
                    case 1: // Não Recebido
                        Nfse.SituacaoInfo = "1 - Não Recebido";
                        Nfse.Situacao = TipoSituacaoNFSe.Nao_Recebido;
                        break;
                    case 2: // Não Processado
                        Nfse.SituacaoInfo = "2 – Não Processado";
                        Nfse.Situacao = TipoSituacaoNFSe.Nao_Processado;
                        break;
                    case 3: // Erro
                        Nfse.SituacaoInfo = "3 – Processado com Erro";
                        Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                        break;
                    case 4: // Processado com Sucesso;
                        Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        // A successful or cancelled lot immediately triggers an invoice lookup by
                        // receipt through the shared query (ConsultaNFSe).
                        var consulta = new ConsultaNFSe();
                        consulta.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    case 5: // Nfse Cancelada
                        Nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        var consulta1 = new ConsultaNFSe();
                        consulta1.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }

                // An empty message list downgrades the status to nonconforming and repeats a lot
                // query through ConsultaNFSe.
                ConsultaNFSe consultaNFSe = new ConsultaNFSe();

                // Whatever status the switch set is then replaced by one of these branches, since
                // the message list is checked for every positive status.
                if (!consultarLoteRpsResposta.ListaMensagemRetorno.Any())
                {
                    Nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                    consultaNFSe.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                    return;
                }
                else
                {
                    Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                    Nfse.SituacaoInfo = string.Join(Environment.NewLine, consultarLoteRpsResposta.ListaMensagemRetorno
                        .Select(s => s.Codigo + " | " + s.Mensagem + " Correção: " + s.Correcao));
                    // E10 is checked first, so it wins over E92, E178 and 1001 when several codes
                    // are returned together; codes other than these keep the joined message text
                    // and the error status.
                    if (consultarLoteRpsResposta.ListaMensagemRetorno.Any(x => x.Codigo.Equals("E10")))
                    {
                        Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        consultaNFSe.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                    }
                    else if (consultarLoteRpsResposta.ListaMensagemRetorno.Any(x => x.Codigo.Equals("E92") | x.Codigo.Equals("E178")))
                    {
                        Nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                        Nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                    }
                    else if (consultarLoteRpsResposta.ListaMensagemRetorno.Any(x => x.Codigo.Equals("1001")))
                    {
                        throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada.");
                    }
                    return;
                }
            }
        }

        internal override void Consultar_NFSePorRPS()
        {
            _consultarNfseRpsEnvio = MontaDadosConsultaNFSeEnvio();
            var xml = Evvavex.Serialization.Xml.XmlHelper.Serialize(_consultarNfseRpsEnvio);
            if (!string.IsNullOrWhiteSpace(xml.OuterXml))
            {
                xml.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
                RemoveSchemasPadrao(xml);
                AssinarClasseComXml(xml, TipoServicoNFSe.Servico_consultar_nfse_rps);
                SalvarXMLEnvioPrefeitura(xml, TipoServicoNFSe.Servico_consultar_nfse_rps);
                var consultarLoteRpsResposta = TransmitirConsultaNFSe(_consultarNfseRpsEnvio);
                ProcessarRetornoConsultaNFSePrefeitura(consultarLoteRpsResposta);
            }
            else
            {
                Nfse.SituacaoInfo = "Ocorre um erro ao processar a NFSe.";
                Nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
            }
        }

        private ConsultarNfsePorRpsConsultarNfseRpsEnvio MontaDadosConsultaNFSeEnvio()
        {
            var model = new ConsultarNfsePorRpsConsultarNfseRpsEnvio();
            model.Prestador = new tcIdentificacaoPrestador();
            model.Prestador.CpfCnpj = Nfse.Emi_CPF_CNPJ.Length <= 11 ? new tcCpfCnpj() { Cpf = Nfse.Emi_CPF_CNPJ } :
                new tcCpfCnpj() { Cnpj = Nfse.Emi_CPF_CNPJ };
            model.Prestador.InscricaoMunicipal = Nfse.Emi_Inscricao_Municipal;

            model.IdentificacaoRps = new tcIdentificacaoRps();
            // Non-numeric receipt numbers are sent as "0"; numeric ones are normalized, e.g.
            // "00123" becomes "123".
            model.IdentificacaoRps.Numero = long.TryParse(Nfse.NumeroRPS, out long numeroRPS) ? numeroRPS.ToString() : "0";
            model.IdentificacaoRps.Serie = Nfse.SerieRPS;
            // Convert.ToSByte throws when the type value does not fit in the range -128 to 127.
            model.IdentificacaoRps.Tipo = Convert.ToSByte(Nfse.TipoRPS);
            return model;
        }

        private ConsultarNfsePorRpsResponseConsultarNfseRpsResposta TransmitirConsultaNFSe(
            ConsultarNfsePorRpsConsultarNfseRpsEnvio consultarNfseRpsEnvio)
        {
            var transmissao = new Transmissao(ServicoNfse, Certificado);
            return transmissao.ConsultarNfsePorRps(consultarNfseRpsEnvio);
        }

        private void ProcessarRetornoConsultaNFSePrefeitura(ConsultarNfsePorRpsResponseConsultarNfseRpsResposta consultarNfseRpsResposta)
        {
            // Starts from an error status with empty info, so a response with neither an invoice
            // nor messages leaves the record in that state.
            Nfse.SituacaoInfo = "";
            Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            var infNfse = consultarNfseRpsResposta?.CompNfse?.Nfse?.InfNfse;
            if (infNfse != null)
            {
                var identificacaoTomador = infNfse?.DeclaracaoPrestacaoServico?.InfDeclaracaoPrestacaoServico?.Tomador?.IdentificacaoTomador;
                if (identificacaoTomador != null)
                {
                    // The CPF is taken when present, otherwise the CNPJ. A taker with no CpfCnpj
                    // yields null here.
                    string cpfCnpj = identificacaoTomador?.CpfCnpj?.Cpf != null ? identificacaoTomador?.CpfCnpj?.Cpf : identificacaoTomador?.CpfCnpj?.Cnpj;

                    if (!string.IsNullOrEmpty(cpfCnpj))
                    {
                        // A taker document that differs from the record's client document means
                        // the receipt number and series already belong to another invoice, so
                        // processing stops with an exception.
                        if (!cpfCnpj.Equals(Nfse.Cli_CPF_CNPJ))
                        {
                            throw new NFSeCustomException("Número de RPS: " + this.Nfse.NumeroNota + ", Série: " + this.Nfse.SerieRPS + " já utilizado. Verifique a configuração de numeração da nota!");
                        }
                    }

                    if (!string.IsNullOrEmpty(infNfse.Numero))
                        Nfse.NumeroNFSe = infNfse.Numero;
                }

                // Success is set whenever the invoice block exists, even when the taker
                // identification is missing and the invoice number was therefore not copied.
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                Nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // Replaces the request XML stored by SalvarXMLEnvioPrefeitura with the serialized
                // response.
                Nfse.RetornoXML = Evvavex.Serialization.Xml.XmlHelper.Serialize(consultarNfseRpsResposta).OuterXml;

                if (!string.IsNullOrWhiteSpace(infNfse.CodigoVerificacao))
                {
                    Nfse.Codigo_Verificacao = infNfse.CodigoVerificacao;
                }

                if (!string.IsNullOrWhiteSpace(infNfse.OutrasInformacoes))
                {
                    var outrasInformacoes = infNfse.OutrasInformacoes;
                    // The Contains check keeps repeated queries from appending the same text
                    // again; the same value is also stored as the invoice link.
                    if (!Nfse.MensagemAdicional.Contains(outrasInformacoes))
                        Nfse.MensagemAdicional += " " + outrasInformacoes;
                    Nfse.OutrasInformacoes = outrasInformacoes;
                    Nfse.LinkNfse = outrasInformacoes;
                }

                // The file name uses the current invoice number and company code, e.g. number "57"
                // and company 3 give "NFSe_57_3.xml"; if the number was not updated above, the
                // earlier value is used.
                var caminho = Path.Combine(PathArquivos.NFSe_Distribuicao, string.Format("NFSe_{0}_{1}.xml", Nfse.NumeroNFSe, Nfse.CodEmpresas));
                XMLHelper.SalvarXml(Nfse.RetornoXML, caminho);

                // The Specified flags mark optional values actually present in the response, so
                // absent rates and bases leave the earlier values; the net value has no flag and
                // is copied only when positive.
                if (infNfse.ValoresNfse.AliquotaSpecified)
                {
                    Nfse.Ret_Aliquota = infNfse.ValoresNfse.Aliquota;
                }
                if (infNfse.ValoresNfse.ValorIssSpecified)
                {
                    Nfse.Ret_ValorIss = infNfse.ValoresNfse.ValorIss;
                }
                if (infNfse.ValoresNfse.BaseCalculoSpecified)
                {
                    Nfse.Ret_BaseCalculo = infNfse.ValoresNfse.BaseCalculo;
                }
                if (infNfse.ValoresNfse.ValorLiquidoNfse > 0)
                {
                    Nfse.Ret_ValorTotalLiquido = infNfse.ValoresNfse.ValorLiquidoNfse;
                }
            }
            else if (consultarNfseRpsResposta.ListaMensagemRetorno.Any())
            {
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                Nfse.SituacaoInfo = string.Join(Environment.NewLine, consultarNfseRpsResposta.ListaMensagemRetorno
                        .Select(s => s.Codigo + " | " + s.Mensagem + " Correção: " + s.Correcao));

                // As in the lot query, E10 takes precedence and starts a follow-up lot query; any
                // code not listed below raises an exception naming the receipt.
                if (consultarNfseRpsResposta.ListaMensagemRetorno.Any(x => x.Codigo.Equals("E10")))
                {
                    Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
                else if (consultarNfseRpsResposta.ListaMensagemRetorno.Any(x => x.Codigo.Equals("E92") || x.Codigo.Equals("E178")))
                {
                    Nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    Nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                else if (consultarNfseRpsResposta.ListaMensagemRetorno.Any(x => x.Codigo.Equals("1001")))
                {
                    throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada.");
                }
                else
                {
                    throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): " + this.Nfse.NumeroNota + ", Série: " + this.Nfse.SerieRPS + ". Contate o Suporte!");
                }
            }
        }

        /// <summary>
        /// Lot status for this service is obtained through the query by receipt.
        /// </summary>
        internal override void Consultar_SituacaoLote()
        {
            Consultar_NFSePorRPS();
        }

        private void RemoveSchemasPadrao(XmlDocument xml)
        {
            // Each assignment to InnerXml reparses the document; only these exact strings are
            // removed, so a declaration or namespace written differently stays in place.
            xml.InnerXml = xml.InnerXml.Replace("<?xml version=\"1.0\" encoding=\"utf-8\"?>", string.Empty);
            xml.InnerXml = xml.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
            xml.InnerXml = xml.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
        }

        private void AssinarClasseComXml(XmlDocument xml, TipoServicoNFSe tipoServicoNFSe)
        {
            var xmlAssinado = new AssinarNFSe(Certificado, tipoServicoNFSe);
            // Service types other than the two queries leave the XML unsigned and the fields
            // unchanged.
            if (tipoServicoNFSe == TipoServicoNFSe.Servico_consultar_lote_rps)
            {
                // The lot query signs the root request element, while the receipt query signs the
                // Prestador element; neither carries an id, so the signature references the whole
                // document.
                xmlAssinado.Assinar(xml, new System.Collections.Generic.List<string> { "ConsultarLoteRpsEnvio" }, "");
                // Re-reads the signed XML into the request field so the signature travels with the
                // object sent; if deserialization fails, the unsigned object built earlier is
                // kept.
                if (XMLHelper.TryDeserializeXml<ConsultarLoteRpsConsultarLoteRpsEnvio>(xml.OuterXml, out var enviarLoteRpsEnvio))
                {
                    _consultarLoteRpsEnvio = enviarLoteRpsEnvio;
                }
            }
            else if (tipoServicoNFSe == TipoServicoNFSe.Servico_consultar_nfse_rps)
            {
                xmlAssinado.Assinar(xml, new System.Collections.Generic.List<string> { "Prestador" }, "");
                if (XMLHelper.TryDeserializeXml<ConsultarNfsePorRpsConsultarNfseRpsEnvio>(xml.OuterXml, out var consultarNfseRps))
                {
                    _consultarNfseRpsEnvio = consultarNfseRps;
                }
            }
        }

        private void SalvarXMLEnvioPrefeitura(XmlDocument xml, TipoServicoNFSe tipoServicoNFSe)
        {
            // Holds the outgoing request until a successful receipt query replaces it with the
            // response.
            Nfse.RetornoXML = xml.OuterXml;

            if (tipoServicoNFSe == TipoServicoNFSe.Servico_consultar_lote_rps)
            {
                // The lot file name has no separator before the note number, e.g. note 10 and
                // company 2 give "consulta_lote_rps10_2.xml", while the receipt query gives
                // "consulta_nfse_por_rps_10_2.xml"; the saved content is the request object, not
                // the signed XmlDocument.
                var caminhoXmlEnvioConsultaLote = Path.Combine(PathArquivos.NFSe_Consulta, string.Format("consulta_lote_rps{0}_{1}.xml", Nfse.NumeroNota, Nfse.CodEmpresas));
                XMLHelper.SalvaClasseDiscoSerializadaXml(caminhoXmlEnvioConsultaLote, _consultarLoteRpsEnvio);
            }
            else if (tipoServicoNFSe == TipoServicoNFSe.Servico_consultar_nfse_rps)
            {
                var caminhoXmlConsultaRPS = Path.Combine(PathArquivos.NFSe_Consulta, string.Format("consulta_nfse_por_rps_{0}_{1}.xml", Nfse.NumeroNota, Nfse.CodEmpresas));
                XMLHelper.SalvaClasseDiscoSerializadaXml(caminhoXmlConsultaRPS, _consultarNfseRpsEnvio);
            }
        }
    }
}
