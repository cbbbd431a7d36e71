/*
 * Builds, saves, validates, sends and processes a single-RPS Ginfes batch for one NFS-e held in
 * `Nfse`. `Transmitir_NFSe` drives the fixed sequence. First it builds the batch, RPS, service,
 * provider and taker objects from `Nfse` fields and signs the result. Next it stores the XML on
 * `Nfse` and writes it to disk, checks it against the bundled v03 schemas, and sends it through
 * `Transmissao`. Finally it reads the reply: it sets `Nfse.Situacao` and `SituacaoInfo`, and on
 * success it may start a batch-status query through `ConsultaNFSe`. Each step either mutates the
 * shared `Nfse` or passes the request object to the next step.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Ginfes_1_0.Serializacao;
using Jalritor.NFS_e.Ginfes_1_0.Schemas;
using System;
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;
using Evvavex.Serialization.Xml;
using Jalritor.NFS_e.UtilNfse;
using static Jalritor.NFS_e.UtilNfse.XMLHelper;
using System.Linq;
using Evvavex.Util;
using Rec_XSD = Jalritor.NFS_e.Ginfes_1_0.Schemas.Rec_XSD;

namespace Jalritor.NFS_e.Ginfes_1_0
{
    internal class TransmitirNFSe : TransmitirV2
    {
        #region Contrutor
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos pathArquivos) : base(servicoNfse, nfse, certificado, pathArquivos)
        {

        }
        #endregion

        #region Metodos Publicos
        public override void Transmitir_NFSe()
        {
            var enviarLoteRpsEnvio = MontaDadosNFSeEnvio();
            // Saving comes before validation, so the batch XML is kept on `Nfse` and on disk even
            // when the schema check then throws.
            SalvaClasseEnvioPrefeitura(enviarLoteRpsEnvio);
            ValidaClasseEnvio(enviarLoteRpsEnvio);
            var enviarLoteRpsResposta = TransmitirNfse(enviarLoteRpsEnvio);
            ProcessarRetornoNfsePrefeitura(enviarLoteRpsResposta);
        }


        private EnviarLoteRpsResposta TransmitirNfse(EnviarLoteRpsEnvio nfseEnvio)
        {
            var transmissao = new Transmissao(ServicoNfse, Certificado);
            return transmissao.RecepcionarLoteRps(nfseEnvio);
        }

        private void ProcessarRetornoNfsePrefeitura(EnviarLoteRpsResposta enviarLoteRpsResposta)
        {
            // Success is the default outcome. The branches below replace it only when the reply
            // carries messages or has no protocol.
            Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
            Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            var listaMensagemRetorno = enviarLoteRpsResposta?.ListaMensagemRetorno?.MensagemRetorno;

            if(!string.IsNullOrWhiteSpace(enviarLoteRpsResposta?.Protocolo)) Nfse.NumeroProtocolo = enviarLoteRpsResposta.Protocolo;
            // The receipt date is copied only when the reply contains one.
            if(enviarLoteRpsResposta?.DataRecebimento != null) Nfse.DataRecebimento = (DateTime)(enviarLoteRpsResposta.DataRecebimento.HasValue ? enviarLoteRpsResposta.DataRecebimento : DateTime.Now);

            if (listaMensagemRetorno != null && listaMensagemRetorno.Any())
            {
                // Any returned message turns the outcome into an error, with one line per message.
                // For example, code "E4", text "X" and correction "Y" give "E4 | X Correção: Y". A
                // null entry adds a line made only of separators.
                Nfse.SituacaoInfo = string.Join(Environment.NewLine, listaMensagemRetorno.Select(s => s?.Codigo + " | " + s?.Mensagem + " Correção: " + s?.Correcao));

                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;

                // The presence of code "E10" among the messages overrides the error and restores
                // success. It then triggers a batch-status query, exactly as the protocol branch
                // does.
                if (listaMensagemRetorno.Any(x => x?.Codigo == "E10"))
                {
                    Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    //Faz a consulta na prefeitura, para retornar o XML completo.
                    var consulta = new ConsultaNFSe();
                    consulta.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
            else if(!string.IsNullOrWhiteSpace(enviarLoteRpsResposta?.Protocolo) && enviarLoteRpsResposta.DataRecebimento != null)
            {
                var consulta = new ConsultaNFSe();
                consulta.Consultar(Nfse, Certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
            }
            else
            {
                // The reply carries neither messages nor a protocol with a date, including a null
                // reply. In that case the note is marked as an error with empty info before
                // throwing.
                Nfse.SituacaoInfo = "";
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada.");
            }
        }
        #endregion

        #region Classe Envio da NFSE
        private void ValidaClasseEnvio(EnviarLoteRpsEnvio enviarLoteRpsEnvio)
        {
            var schemaXsds = new List<SchemaXSD>();
            // Only the main schema carries a target namespace. The types and XML-signature schemas
            // are registered with an empty namespace, so the validator resolves them by their own
            // declarations.
            schemaXsds.Add(new SchemaXSD() { NameSpace = "http://www.ginfes.com.br/servico_enviar_lote_rps_envio_v03.xsd", Xsd = Rec_XSD.servico_enviar_lote_rps_envio_v03 });
            schemaXsds.Add(new SchemaXSD() { NameSpace = "", Xsd = Rec_XSD.tipos_v03 });
            schemaXsds.Add(new SchemaXSD() { NameSpace = "", Xsd = Rec_XSD.xmldsig_core_schema20020212 });

            // The already-signed object is serialized again, so the signature elements are
            // validated along with the data.
            var nfseXml = XmlHelper.Serialize(enviarLoteRpsEnvio);
            XMLHelper.ValidarXML(nfseXml, schemaXsds);
        }

        private EnviarLoteRpsEnvio MontaDadosNFSeEnvio()
        {
            var enviarLoteRps = new EnviarLoteRpsEnvio();
            // Each builder attaches its node to its parent and returns it: batch, then RPS info,
            // then service, provider and taker, all filling the same `infRps`.
            var loteRps = Gerar_tcLoteRps(enviarLoteRps);
            var infRps = Gerar_Lista_tcRps(loteRps);
            Gerar_Servico(infRps);
            Gerar_Prestador(infRps);
            Gerar_Tomador(infRps);

            // Signing must come last because it works on a serialized snapshot, and a field
            // changed afterwards would not be covered by the signature.
            AssinarClasseEnvioPrefeitura(ref enviarLoteRps);

            return enviarLoteRps;
        }


        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps)
        {
            var loteRps = new tcLoteRps
            {
                Id = "L" + Nfse.NumeroLote,
                NumeroLote = Nfse.NumeroLote,
                Cnpj = Nfse.Emi_CPF_CNPJ,
                InscricaoMunicipal = Nfse.Emi_Inscricao_Municipal,
                QuantidadeRps = 1
            };

            enviarLoteRps.LoteRps = loteRps;

            return enviarLoteRps.LoteRps;
        }

        private tcInfRps Gerar_Lista_tcRps(tcLoteRps loteRps)
        {
            var identificacaoRps = new tcIdentificacaoRps
            {
                Numero = Nfse.NumeroRPS.ToString(),
                Serie = Nfse.SerieRPS,
                Tipo = Convert.ToSByte(int.TryParse(Nfse.TipoRPS.ToString(), out int ret) ? ret : 1),
            };

            var regimeEspecialTributacao = ConversorHelper.Int(Nfse.Emi_RegimeEspecialTributacao);
            // The defaults are 1 for the nature of the operation and 2 for the Simples Nacional
            // option when the stored text does not parse.
            var naturezaOperacao = int.TryParse(Nfse.Emi_NaturezaOperacao, out int retNaturezaOperacao) ? retNaturezaOperacao : 1;
            var optanteSimplesNacional = int.TryParse(Nfse.Emi_OptanteSimplesNacional, out int retOptanteSimplesNacional) ? retOptanteSimplesNacional : 2;

            var infRps = new tcInfRps
            {
                Id = "R" + Nfse.NumeroRPS,
                Status = 1,
                DataEmissao = ConversorHelper.Date(),
                IdentificacaoRps = identificacaoRps,

                RegimeEspecialTributacao = Convert.ToSByte(regimeEspecialTributacao),
                RegimeEspecialTributacaoSpecified = regimeEspecialTributacao > 0,

                NaturezaOperacao = Convert.ToSByte(naturezaOperacao),
                OptanteSimplesNacional = Convert.ToSByte(optanteSimplesNacional),
                IncentivadorCultural = Convert.ToSByte(2),
            };

            var rps = new tcRps
            {
                InfRps = infRps
            };

            loteRps.ListaRps = new tcRps[] { rps };

            return rps.InfRps;
        }

        private tcDadosServico Gerar_Servico(tcInfRps infRps)
        {
            #region montagem dos valores

            var tcValores = new tcValores();

            #region Valores

            // Each amount goes through `Round()` first. Most optional elements are then emitted
            // only when the rounded value is greater than zero, so a zero value is omitted rather
            // than sent as 0.00.
            var valorServicos = Nfse.Valor_Total_Servicos.Round();
            tcValores.ValorServicos = valorServicos;

            var valorDeducoes = Nfse.Outras_Deducoes.Round();
            tcValores.ValorDeducoes = valorDeducoes;
            tcValores.ValorDeducoesSpecified = valorDeducoes > 0;

            var valorPis = Nfse.PIS.Round();
            tcValores.ValorPis = valorPis;
            tcValores.ValorPisSpecified = valorPis > 0;

            var valorCofins = Nfse.Cofins.Round();
            tcValores.ValorCofins = valorCofins;
            tcValores.ValorCofinsSpecified = valorCofins > 0;

            var valorInss = Nfse.INSS.Round();
            tcValores.ValorInss = valorInss;
            tcValores.ValorInssSpecified = valorInss > 0;

            var valorIr = Nfse.IRRF.Round();
            tcValores.ValorIr = valorIr;
            tcValores.ValorIrSpecified = valorIr > 0;

            var valorCsll = Nfse.CSLL.Round();
            tcValores.ValorCsll = valorCsll;
            tcValores.ValorCsllSpecified = valorCsll > 0;

            // The ISS-retained flag is 1 when any amount is retained and 2 otherwise. For example,
            // a retained amount of 12.50 gives 1, and 0 gives 2.
            var issRetido = Nfse.ISSQN_Retido > 0 ? 1 : 2;
            tcValores.IssRetido = Convert.ToSByte(issRetido);

            var valorIss = Nfse.ISSQN.Round();
            tcValores.ValorIss = valorIss;
            tcValores.ValorIssSpecified = valorIss > 0;
            
            var valorIssRetido = Nfse.ISSQN_Retido.Round();
            tcValores.ValorIssRetido = valorIssRetido;
            tcValores.ValorIssRetidoSpecified = valorIssRetido > 0;
            
            var outrasRetencoes = Nfse.Outras_Retencoes.Round();
            tcValores.OutrasRetencoes = outrasRetencoes;
            tcValores.OutrasRetencoesSpecified = outrasRetencoes > 0;

            var baseCalculo = Nfse.Base_Calculo.Round();
            tcValores.BaseCalculo = baseCalculo;
            tcValores.BaseCalculoSpecified = baseCalculo > 0;

            var aliquota = Nfse.AliquotaISS.Round();
            tcValores.Aliquota = aliquota;
            tcValores.AliquotaSpecified = aliquota > 0;

            var valorLiquidoNfse = Nfse.Valor_Total_Liquido.Round();
            tcValores.ValorLiquidoNfse = valorLiquidoNfse;
            tcValores.ValorLiquidoNfseSpecified = valorLiquidoNfse > 0;

            var descontoIncondicional = Nfse.Desconto_Incondicional.Round();
            tcValores.DescontoIncondicionado = descontoIncondicional;
            tcValores.DescontoIncondicionadoSpecified = descontoIncondicional > 0;

            // The conditional discount is never sent.
            tcValores.DescontoCondicionado = 0;
            tcValores.DescontoCondicionadoSpecified = false;

            #endregion

            #endregion

            var tcDadosServico = new tcDadosServico();

            // For incidence "D", the rate is dropped unless the issuer's Simples Nacional option
            // parses as 1. The same default of 2 applies here as in the RPS info, so an unparsable
            // value drops the rate.
            if (Nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                tcValores.AliquotaSpecified = false;

                var optanteSimplesNacional = int.TryParse(Nfse.Emi_OptanteSimplesNacional, out int retOptanteSimplesNacional) ? retOptanteSimplesNacional : 2;
                if (optanteSimplesNacional == 1)
                    tcValores.AliquotaSpecified = true;


            }

            // The service code must contain a dot, such as "01.07". A code such as "0107" stops
            // the build with this message.
            if (!Nfse.Cod_Servico.Contains("."))
                throw new NFSeCustomException("Lista de Serv.LC 116/03 no formado inválido. Exemplo: 00.00");

            tcDadosServico.ItemListaServico = Nfse.Cod_Servico;

            // The CNAE code is sent only when it parses as a positive integer, so blank or "0"
            // omits it.
            if(int.TryParse(Nfse.Emi_CNAE, out int codigoCnae) && codigoCnae > 0)
            {
                tcDadosServico.CodigoCnae = codigoCnae;
                tcDadosServico.CodigoCnaeSpecified = true;
            }

            tcDadosServico.CodigoTributacaoMunicipio = Nfse.Cod_TributacaoMunicipio;
            // Incidence "D" uses the issuer's IBGE city code. Any other value uses the incidence
            // city code.
            tcDadosServico.CodigoMunicipio = Nfse.IncidenciaISSQN.ToUpper() == "D" ? Nfse.Emi_Cod_MunicipioIBGE : Nfse.CodCidadeIBGEIncidenciaISSQN;
            tcDadosServico.Discriminacao = UtilNfse.MontarDescricaoProdutosHelper.MontaDescricao(Nfse, false);
            tcDadosServico.Valores = tcValores;

            infRps.Servico = tcDadosServico;

            return infRps.Servico;
        }
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfRps infRps)
        {
            var tcIdentificacaoPrestador = new tcIdentificacaoPrestador
            {
                Cnpj = Nfse.Emi_CPF_CNPJ,
                InscricaoMunicipal = Nfse.Emi_Inscricao_Municipal?.ToString()
            };

            infRps.Prestador = tcIdentificacaoPrestador;

            return tcIdentificacaoPrestador;
        }

        private tcDadosTomador Gerar_Tomador(tcInfRps infRps)
        {
            var identificacaoTomador = new tcIdentificacaoTomador();

            // Without a CPF or CNPJ, the taker identification stays an empty object.
            if (!string.IsNullOrEmpty(Nfse.Cli_CPF_CNPJ))
            {
                identificacaoTomador = new tcIdentificacaoTomador { CpfCnpj = new tcCpfCnpj(Nfse.Cli_CPF_CNPJ) };
            }

            var endereco = new tcEndereco
            {
                Endereco = Nfse.Cli_Logradouro,
                Numero = !string.IsNullOrWhiteSpace(Nfse.Cli_Numero) ? Nfse.Cli_Numero : "1",
                Bairro = Nfse.Cli_Bairro,
                Uf = Nfse.Cli_Estado,
                Complemento = string.IsNullOrWhiteSpace(Nfse.Cli_Complemento) ? null : Nfse.Cli_Complemento
            };

            // The city code is left out for state "EX". Every other state sends it and marks it as
            // specified.
            if (Nfse.Cli_Estado != "EX")
            {
                endereco.CodigoMunicipio = Nfse.Cli_Cod_Municipio;
                endereco.CodigoMunicipioSpecified = true;
            }

            // The CEP is sent only when the whole text parses as an integer. "01310100" is sent,
            // while "01310-100" fails to parse and is omitted.
            if (int.TryParse(Nfse.Cli_CEP, out int cep))
            {
                endereco.Cep = cep;
                endereco.CepSpecified = true;
            }

            var contato = new tcContato();

            if (!string.IsNullOrWhiteSpace(Nfse.Cli_Telefone))
            {
                // Only digits are kept, so "(11) 9999-0000" becomes "1199990000".
                contato.Telefone = new string(Nfse.Cli_Telefone.Where(char.IsDigit).ToArray());
            }

            if (!string.IsNullOrWhiteSpace(Nfse.Cli_email))
            {
                // From a semicolon-separated list, only the first address is sent, so "a@x;b@y"
                // sends "a@x".
                contato.Email = Nfse.Cli_email.Contains(";") ? Nfse.Cli_email.Split(';')[0] : Nfse.Cli_email;
            }

            var tcDadosTomador = new tcDadosTomador
            {
                IdentificacaoTomador = identificacaoTomador,
                RazaoSocial = Nfse.Cli_RazaoSocial,
                Endereco = endereco,
                Contato = contato
            };

            infRps.Tomador = tcDadosTomador;

            return infRps.Tomador;
        }

        //Assina a classe enviar loteRps
        private void AssinarClasseEnvioPrefeitura(ref EnviarLoteRpsEnvio enviarLoteRpsEnvio)
        {
            var xmlNFSeEnvioNFSe = XmlHelper.Serialize(enviarLoteRpsEnvio);

            var assinar = new AssinarNFSe(Certificado, TipoServicoNFSe.Servico_enviar_lote_rps);
            // The signature is applied to the `LoteRps` and `InfRps` elements, each referenced by
            // its `Id` attribute.
            assinar.Assinar(xmlNFSeEnvioNFSe, new List<string>() { "LoteRps", "InfRps" }, "Id");

            // The signed XML is read back into a new object that replaces the caller's reference.
            // If it cannot be read back, the unsigned object is kept.
            if (XMLHelper.TryDeserializeXml<EnviarLoteRpsEnvio>(xmlNFSeEnvioNFSe.OuterXml, out EnviarLoteRpsEnvio auxNfse))
            {
                enviarLoteRpsEnvio = auxNfse;
            }
        }

        //Guarda o XML de envio na NFSe e salva o lote em disco.
        private void SalvaClasseEnvioPrefeitura(EnviarLoteRpsEnvio enviarLoteRpsEnvio)
        {
            var xmlNFSeEnvioNFSe = XmlHelper.Serialize(enviarLoteRpsEnvio);
            // Character substitution runs on the children of the document's second top-level node
            // (index 1). It affects only the copy stored in `RetornoXML`, not the file written
            // below.
            TextoHelper.SubstituiCaracteresHTML(xmlNFSeEnvioNFSe.ChildNodes[1].ChildNodes);
            Nfse.RetornoXML = xmlNFSeEnvioNFSe.OuterXml;

            // For example, note 10 of company 3 gives "nfse_lote_10_3.xml" in the batch folder.
            var path = System.IO.Path.Combine(PathArquivos.NFSe_Lote, string.Format("nfse_lote_{0}_{1}.xml", Nfse.NumeroNota, Nfse.CodEmpresas));
            // The file is written from the object itself, so it does not carry the character
            // substitution applied above.
            XMLHelper.SalvaClasseDiscoSerializadaXml(path, enviarLoteRpsEnvio);
        }
        #endregion
    }
}
