/*
 * Builds, signs, saves and sends three municipal NFS-e queries: lot status, lot contents, and
 * NFS-e by RPS. It then maps each reply onto the shared Nfse record. Each internal entry point
 * runs the same order of steps. It assembles the request from Nfse fields, which includes signing.
 * It saves the request XML to disk and into Nfse.RetornoXML, transmits it through a new
 * Transmissao, and interprets the response into Situacao and SituacaoInfo. Some replies chain into
 * a further query through ConsultaNFSe.Consultar with another service type. A reply carrying
 * neither usable data nor messages raises NFSeCustomException.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Ginfes_1_0.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Serialization.Xml;
using Evvavex.Util;
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Ginfes_1_0
{
    internal class ConsultasNFSe : ConsultasV2
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNfse, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
            : base(servicoNfse, nfse, certificado, path_Arquivos)
        {
        }

        /// <summary>
        /// Signing happens inside the assembly step, so both the saved file and the transmitted
        /// request are the signed form returned there.
        /// </summary>
        internal override void Consultar_SituacaoLote()
        {
            var consultarSituacaoLoteRpsEnvio = MontaDadosConsultaSituacaoLoteEnvio();

            SalvaClasseEnvioPrefeitura(consultarSituacaoLoteRpsEnvio);

            var consultarSituacaoLoteRpsResposta = TransmitirConsultaSituacaoLote(consultarSituacaoLoteRpsEnvio);

            ProcessarRetornoConsultaSituacaoLotePrefeitura(consultarSituacaoLoteRpsResposta);
        }

        private ConsultarSituacaoLoteRpsEnvio MontaDadosConsultaSituacaoLoteEnvio()
        {
            var prestador = new tcIdentificacaoPrestador
            {
                Cnpj = Nfse.Emi_CPF_CNPJ,
                InscricaoMunicipal = Nfse.Emi_Inscricao_Municipal
            };

            var consultarSituacaoLoteRpsEnvio = new ConsultarSituacaoLoteRpsEnvio
            {
                Protocolo = Nfse.NumeroProtocolo,
                Prestador = prestador
            };

            // The argument is passed by ref because signing can replace the object with a copy
            // deserialized from the signed XML. If that deserialization fails, the unsigned object
            // is kept and returned.
            AssinarClasseConsultaPrefeitura(ref consultarSituacaoLoteRpsEnvio, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);

            return consultarSituacaoLoteRpsEnvio;
        }

        private ConsultarSituacaoLoteRpsResposta TransmitirConsultaSituacaoLote(ConsultarSituacaoLoteRpsEnvio consultarNfseRpsEnvio)
        {
            var transmissao = new Transmissao(ServicoNfse, Certificado);

            return transmissao.ConsultarSituacaoLoteRPS(consultarNfseRpsEnvio);
        }

        private void ProcessarRetornoConsultaSituacaoLotePrefeitura(ConsultarSituacaoLoteRpsResposta consultarSituacaoLoteRpsResposta)
        {
            var consultaNfse = new ConsultaNFSe();

            // The null-conditional chain gives null when the response, its message list or its
            // entries are absent. The else-if branch below relies on this.
            var tcMensagemRetorno = consultarSituacaoLoteRpsResposta?.ListaMensagemRetorno?.MensagemRetorno;

            // A Situacao code takes precedence over any messages. A value other than "1" to "5"
            // matches no case and leaves Nfse untouched.
            if (!string.IsNullOrWhiteSpace(consultarSituacaoLoteRpsResposta.Situacao))
            {
                switch (consultarSituacaoLoteRpsResposta.Situacao)
                {
                    case "1":
                        Nfse.SituacaoInfo = "1 - Não Recebido";
                        Nfse.Situacao = TipoSituacaoNFSe.Nao_Recebido;
                        break;
                    case "2":
                        Nfse.SituacaoInfo = "2 – Não Processado";
                        Nfse.Situacao = TipoSituacaoNFSe.Nao_Processado;
                        break;
                    case "3":
                        Nfse.SituacaoInfo = "3 – Processado com Erro";
                        Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;

                        // Status 3 marks the note as processed with error and then runs a lot-RPS
                        // query. That query goes through a new ConsultaNFSe that receives this
                        // same Nfse and certificate.
                        consultaNfse.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_lote_rps);

                        break;
                    case "4":
                        Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        // Codes 4 and 5 both end in Processado_Com_Sucesso and a query by RPS.
                        // Only the SituacaoInfo text tells them apart.
                        consultaNfse.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                        break;
                    case "5":
                        Nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        consultaNfse.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                }
            }
            else if (tcMensagemRetorno != null && tcMensagemRetorno.Any())
            {
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                // Messages are joined one per line as "Codigo | Mensagem Correção: Correcao". For
                // example, Codigo E5, Mensagem "X" and Correcao "Y" give "E5 | X Correção: Y".
                // This text stays as the result unless one of the codes below matches.
                Nfse.SituacaoInfo = string.Join(Environment.NewLine,
                    tcMensagemRetorno.Select(s => s.Codigo + " | " + s.Mensagem + " Correção: " + s.Correcao));

                // E10 is tested before E92/E178, so a reply carrying both counts as success. In
                // this method E10 chains into the plain NFS-e query.
                if (tcMensagemRetorno.Any(x => x.Codigo.Equals("E10")))
                {
                    Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    consultaNfse.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_nfse);
                    return;
                }

                // E92 or E178 marks the note as waiting. Any other set of codes leaves
                // Processado_Com_Erro with the joined message text.
                if (tcMensagemRetorno.Any(x => x.Codigo.Equals("E92") || x.Codigo.Equals("E178")))
                {
                    Nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    Nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                    return;
                }
            }
            else
            {
                // Reached when the reply has neither a Situacao nor any return message.
                throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada.");
            }
        }

        internal override void Consultar_LoteRPS()
        {
            var consultarLoteRpsEnvio = MontaDadosConsultaLoteEnvio();

            SalvaClasseEnvioPrefeitura(consultarLoteRpsEnvio);

            var consultarNfseRpsResposta = TransmitirConsultaLote(consultarLoteRpsEnvio);

            ProcessarConsultaLoteRetornoPrefeitura(consultarNfseRpsResposta);
        }

        private ConsultarLoteRpsEnvio MontaDadosConsultaLoteEnvio()
        {
            var prestador = new tcIdentificacaoPrestador
            {
                Cnpj = Nfse.Emi_CPF_CNPJ,
                InscricaoMunicipal = Nfse.Emi_Inscricao_Municipal
            };

            var consultarLoteRpsEnvio = new ConsultarLoteRpsEnvio
            {
                Id = "CL" + Nfse.NumeroNFSe,
                Protocolo = Nfse.NumeroProtocolo,
                Prestador = prestador
            };

            AssinarClasseConsultaPrefeitura(ref consultarLoteRpsEnvio, TipoServicoNFSe.Servico_consultar_lote_rps);

            return consultarLoteRpsEnvio;
        }

        private ConsultarLoteRpsResposta TransmitirConsultaLote(ConsultarLoteRpsEnvio consultarNfseRpsEnvio)
        {
            var transmissao = new Transmissao(ServicoNfse, Certificado);

            return transmissao.ConsultarLoteRPS(consultarNfseRpsEnvio);
        }

        private void ProcessarConsultaLoteRetornoPrefeitura(ConsultarLoteRpsResposta consultarLoteRpsResposta)
        {
            var consultaNfse = new ConsultaNFSe();

            var compNfse = consultarLoteRpsResposta?.ListaNfse?.CompNfse;
            var tcMensagemRetorno = consultarLoteRpsResposta?.ListaMensagemRetorno?.MensagemRetorno;

            // Any non-null CompNfse list sets Inconformidade, whatever it contains. The code then
            // delegates to the plain NFS-e query and returns without reading the messages.
            if (compNfse != null)
            {
                Nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                consultaNfse.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_nfse);
                return;
            }

            if (tcMensagemRetorno != null && tcMensagemRetorno.Any())
            {
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                Nfse.SituacaoInfo = string.Join(Environment.NewLine,
                    tcMensagemRetorno.Select(s => s.Codigo + " | " + s.Mensagem + " Correção: " + s.Correcao));

                // Unlike the lot-status handler, E10 here chains into the query by RPS rather than
                // the plain NFS-e query.
                if (tcMensagemRetorno.Any(x => x.Codigo.Equals("E10")))
                {
                    Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    consultaNfse.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                    return;
                }

                if (tcMensagemRetorno.Any(x => x.Codigo.Equals("E92") || x.Codigo.Equals("E178")))
                {
                    Nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    Nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                    return;
                }

                // E4 also means waiting, with different text. It is checked after E92/E178, so
                // those take priority when both appear.
                if (tcMensagemRetorno.Any(x => x.Codigo.Equals("E4")))
                {
                    Nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    Nfse.SituacaoInfo = "Aguardando processamento do RPS.";
                    return;
                }
            }
            else
            {
                throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada.");
            }
        }

        internal override void Consultar_NFSePorRPS()
        {
            var consultarNfseRpsEnvio = MontaDadosConsultaNFSeRpsEnvio();

            SalvaClasseEnvioPrefeitura(consultarNfseRpsEnvio);

            var consultarNfseRpsResposta = TransmitirConsultaNFSe(consultarNfseRpsEnvio);

            ProcessarRetornoConsultaNFSePrefeitura(consultarNfseRpsResposta);
        }

        private ConsultarNfseRpsEnvio MontaDadosConsultaNFSeRpsEnvio()
        {
            // Convert.ToSByte throws OverflowException when TipoRPS lies outside the sbyte range
            // of -128 to 127.
            var identificacaoRps = new tcIdentificacaoRps
            {
                Numero = Nfse.NumeroRPS,
                Serie = Nfse.SerieRPS,
                Tipo = Convert.ToSByte(Nfse.TipoRPS)
            };

            var prestador = new tcIdentificacaoPrestador
            {
                Cnpj = Nfse.Emi_CPF_CNPJ,
                InscricaoMunicipal = Nfse.Emi_Inscricao_Municipal
            };

            var consultarNfseRpsEnvio = new ConsultarNfseRpsEnvio
            {
                Prestador = prestador,
                IdentificacaoRps = identificacaoRps,
            };

            AssinarClasseConsultaPrefeitura(ref consultarNfseRpsEnvio, TipoServicoNFSe.Servico_consultar_nfse_rps);

            return consultarNfseRpsEnvio;
        }

        private ConsultarNfseRpsResposta TransmitirConsultaNFSe(ConsultarNfseRpsEnvio consultarNfseRpsEnvio)
        {
            var transmissao = new Transmissao(ServicoNfse, Certificado);

            return transmissao.ConsultarNFSeRps(consultarNfseRpsEnvio);
        }

        private void ProcessarRetornoConsultaNFSePrefeitura(ConsultarNfseRpsResposta consultarNfseRpsResposta)
        {
            // The state is preset to error with empty info. A message list that matches no special
            // code therefore ends as Processado_Com_Erro carrying only the joined text.
            Nfse.SituacaoInfo = "";
            Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;

            var inf = consultarNfseRpsResposta?.CompNfse?.Nfse?.InfNfse;
            var tcMensagemRetorno = consultarNfseRpsResposta?.ListaMensagemRetorno?.MensagemRetorno;

            if (inf != null)
            {
                var tomador = inf?.TomadorServico;

                if (tomador != null)
                {
                    // When the reply names a taker whose CPF/CNPJ differs from Nfse.Cli_CPF_CNPJ,
                    // the RPS number and series already belong to another note, and the method
                    // throws. The comparison is an exact string match. An empty or missing taker
                    // document skips the check.
                    var taker = tomador?.IdentificacaoTomador?.CpfCnpj?.GetCpfCnpj();

                    if (!string.IsNullOrWhiteSpace(taker))
                        if (!taker.Equals(Nfse.Cli_CPF_CNPJ))
                            throw new NFSeCustomException(
                                "Número de RPS: " + Nfse.NumeroNota + ", Série: " + Nfse.SerieRPS +
                                " já utilizado. Verifique a configuração de numeração da nota!");
                }

                // NumeroNFSe is updated before the distribution file name is built below, so that
                // name uses the number returned by the service.
                if (!string.IsNullOrEmpty(inf.Numero)) Nfse.NumeroNFSe = inf.Numero;

                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                Nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // This replaces the request XML stored by SalvaClasseEnvioPrefeitura with the
                // serialized response.
                Nfse.RetornoXML = XmlHelper.Serialize(consultarNfseRpsResposta).OuterXml;

                if (!string.IsNullOrWhiteSpace(inf.CodigoVerificacao))
                    Nfse.Codigo_Verificacao = inf.CodigoVerificacao;

                if (!string.IsNullOrWhiteSpace(inf.OutrasInformacoes))
                {
                    var outrasInformacao = inf.OutrasInformacoes;

                    // The extra information is appended only when MensagemAdicional does not
                    // already contain it, so repeating the query does not duplicate the text.
                    if (!Nfse.MensagemAdicional.Contains(outrasInformacao))
                    {
                        Nfse.MensagemAdicional += " " + outrasInformacao;
                    }

                    // The same OutrasInformacoes text is stored both as OutrasInformacoes and as
                    // LinkNfse.
                    Nfse.OutrasInformacoes = outrasInformacao;
                    Nfse.LinkNfse = outrasInformacao;
                }

                // For example, NumeroNFSe "55" and CodEmpresas 3 give "NFSe_55_3.xml" under
                // NFSe_Distribuicao.
                var pathXml = Path.Combine(PathArquivos.NFSe_Distribuicao, string.Format("NFSe_{0}_{1}.xml", Nfse.NumeroNFSe, Nfse.CodEmpresas));

                XMLHelper.SalvarXml(Nfse.RetornoXML, pathXml, false);

                // The *Specified flags follow the XmlSerializer convention for optional elements.
                // Each value is copied only when its element was present in the reply.
                if (inf.Servico.Valores.AliquotaSpecified)
                    Nfse.Ret_Aliquota = inf.Servico.Valores.Aliquota;

                if (inf.Servico.Valores.ValorIssSpecified)
                    Nfse.Ret_ValorIss = inf.Servico.Valores.ValorIss;

                if (inf.Servico.Valores.BaseCalculoSpecified)
                    Nfse.Ret_BaseCalculo = inf.Servico.Valores.BaseCalculo;

                // ValorLiquidoNfse has no Specified flag, so a zero or negative amount is treated
                // as absent and the previous Ret_ValorTotalLiquido is kept.
                if (inf.Servico.Valores.ValorLiquidoNfse > 0)
                    Nfse.Ret_ValorTotalLiquido = inf.Servico.Valores.ValorLiquidoNfse;
            }
            else if (tcMensagemRetorno != null && tcMensagemRetorno.Any())
            {
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                Nfse.SituacaoInfo = string.Join(Environment.NewLine,
                    tcMensagemRetorno.Select(s => s.Codigo + " | " + s.Mensagem + " Correção: " + s.Correcao));

                // In this handler E10 chains into a lot-RPS query instead of the NFS-e queries
                // used by the other handlers.
                if (tcMensagemRetorno.Any(x => x.Codigo.Equals("E10")))
                {
                    Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    new ConsultaNFSe().Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_lote_rps);

                    return;
                }

                if (tcMensagemRetorno.Any(x => x.Codigo.Equals("E92") || x.Codigo.Equals("E178")))
                {
                    Nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    Nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";

                    return;
                }
            }
            else
            {
                // Reached when the reply holds neither an NFS-e nor any return message. The text
                // includes NumeroNota and SerieRPS to identify the RPS.
                throw new NFSeCustomException(
                    "O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): " +
                    Nfse.NumeroNota + ", Série: " + Nfse.SerieRPS + ". Contate o Suporte!");
            }
        }

        /// <summary>
        /// Serializes the request and signs the XML in place. The signed element is "Protocolo" for
        /// both lot requests and "Prestador" for the query by RPS. Any other type is serialized but
        /// not signed. The XML is then deserialized back into T, and the result replaces the
        /// caller's object only when that succeeds.
        /// </summary>
        private void AssinarClasseConsultaPrefeitura<T>(ref T consultaEnvio, TipoServicoNFSe tipoServicoNFSe)
        {
            var assinar = new AssinarNFSe(Certificado, tipoServicoNFSe);
            var consultaEnvioXml = consultaEnvio.Serialize();

            if (consultaEnvio is ConsultarSituacaoLoteRpsEnvio || consultaEnvio is ConsultarLoteRpsEnvio)
            {
                assinar.Assinar(consultaEnvioXml, new System.Collections.Generic.List<string> { "Protocolo" }, string.Empty);
            }
            else if (consultaEnvio is ConsultarNfseRpsEnvio)
            {
                assinar.Assinar(consultaEnvioXml, new System.Collections.Generic.List<string> { "Prestador" }, string.Empty);
            }

            if (XMLHelper.TryDeserializeXml(consultaEnvioXml.OuterXml, out T consultaEnvioAssinada))
            {
                consultaEnvio = consultaEnvioAssinada;
            }
        }

        private void SalvaClasseEnvioPrefeitura<T>(T consultaEnvio)
        {
            var pathXml = string.Empty;

            var consultaEnvioXml = consultaEnvio.Serialize();

            // ChildNodes[1] takes the document's second child node. In a document that starts with
            // an XML declaration, that node is the root element. The replacement is applied to the
            // root's children.
            consultaEnvioXml.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();

            // RetornoXML holds this request XML until a response handler overwrites it. Only the
            // successful by-RPS path does so in this class.
            Nfse.RetornoXML = consultaEnvioXml.OuterXml;

            // The file names use NumeroNota and CodEmpresas. For example, NumeroNota 10 and
            // CodEmpresas 3 give "consulta_lote_rps10_3.xml" for a lot query.
            if (consultaEnvio is ConsultarSituacaoLoteRpsEnvio)
            {
                pathXml = Path.Combine(PathArquivos.NFSe_Consulta, string.Format("consulta_situacao_lote{0}_{1}.xml", Nfse.NumeroNota, Nfse.CodEmpresas));
            }
            else if (consultaEnvio is ConsultarLoteRpsEnvio)
            {
                pathXml = Path.Combine(PathArquivos.NFSe_Consulta, string.Format("consulta_lote_rps{0}_{1}.xml", Nfse.NumeroNota, Nfse.CodEmpresas));
            }
            else if (consultaEnvio is ConsultarNfseRpsEnvio)
            {
                pathXml = Path.Combine(PathArquivos.NFSe_Consulta, string.Format("consulta_nfse_por_rps_{0}_{1}.xml", Nfse.NumeroNota, Nfse.CodEmpresas));
            }

            // Any other request type leaves the path empty, so nothing is written. The file is
            // produced from the object itself, so the character replacement above is not part of
            // it.
            if (!string.IsNullOrWhiteSpace(pathXml))
                XMLHelper.SalvaClasseDiscoSerializadaXml(pathXml, consultaEnvio);
        }
    }
}
