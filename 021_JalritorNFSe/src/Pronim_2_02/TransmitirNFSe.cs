/*
 * Builds a signed batch (EnviarLoteRpsEnvio) request holding a single NFS-e, sends it and records
 * the reply on the same CAD_NFSe entity. Transmitir_NFSe drives the flow. GeraLote assembles the
 * serializable object tree through the Gerar_* builders, which must run in their fixed order
 * because Gerar_Servico reads a field that Gerar_Lista_tcRps sets. The tree is serialized to a
 * file, reloaded, stripped of its default namespace, signed and saved back, and then Transmissao
 * posts it. ProcessaRetorno reads the protocol, receipt date and error codes into nfse, and issues
 * ConsultaNFSe queries when the reply shows the batch already exists or already carries notes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Jalritor.NFS_e.Entidade;
using Evvavex.Util;
using System.Xml.Serialization;
using System.Xml;
using Jalritor.NFS_e.Pronim_2_02.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System.Net.Http;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.NFS_e.Pronim_2_02
{
    /// <summary>
    /// Transmitter for this layout; it overrides Transmitir_NFSe from the Transmitir base, whose
    /// _servicoNfse field is handed to Transmissao.
    /// </summary>
    class TransmitirNFSe : Transmitir
    {

        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) 
            : base(servicoNfse) { }
        
        /// <summary>
        /// Updates nfse in place: NumeroLote, NumeroRPS, NumeroProtocolo, DataRecebimento, Situacao
        /// and SituacaoInfo may all change. GeraLote runs before any file is created, so its
        /// validation exceptions leave nothing on disk.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Serializacao.servico_nfse.EnviarLoteRpsEnvio loteToEnvio = GeraLote(nfse);

            string fileName = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // Example: NumeroNota 123 and CodEmpresas 4 give "nfse_lote_123_4.xml" in the
            // NFSe_Lote folder. FileMode.Create truncates an existing file, so resending the same
            // note overwrites its earlier batch file.
            string filePath = path_Arquivos.NFSe_Lote + "\\" + fileName;
            XmlSerializer writer = new XmlSerializer(typeof(Serializacao.servico_nfse.EnviarLoteRpsEnvio));
            Stream fileStream = new FileStream(filePath, FileMode.Create);
            var stream = new StreamWriter(fileStream, UTF8Encoding.UTF8);
            writer.Serialize(fileStream, loteToEnvio);
            fileStream.Close();

            // Assina o XML em memoria e substitui o XML serializado que exige que todas as tags exista, mesmo quando estão nulas
            if (File.Exists(filePath))
            {
                XmlDocument xml = new XmlDocument();
                xml.PreserveWhitespace = false;
                xml.Load(filePath);
                // Assigning InnerXml reparses the document, so the namespace declaration removed
                // here is absent from what gets signed and sent.
                xml.InnerXml = xml.InnerXml.Replace("xmlns=\"http://www.abrasf.org.br/nfse.xsd\"", string.Empty);
                // ChildNodes[1] relies on the serialized file starting with the XML declaration,
                // which makes the second child the root element.
                TextoHelper.SubstituiCaracteresHTML(xml.ChildNodes[1].ChildNodes);

                // These element names go to the signer with the attribute name "Id", matching the
                // Id values GeraLote sets: "L" plus the batch number and "R" plus the RPS number.
                List<string> referenceIds = new List<string> { "InfDeclaracaoPrestacaoServico", "LoteRps" };
                AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps);
                xml = assinar.Assinar(xml, referenceIds, "Id");
                // Overwrites the batch file, so the copy on disk is the signed document that is
                // transmitted.
                xml.Save(filePath);

                Transmissao transmitir = new Transmissao(_servicoNfse, certificado);
                var xmlRetorno = transmitir.EnviarLoteRpsEnvio(xml);

                // ProcessaRetorno may already have run a ConsultaNFSe query, which can fill
                // Codigo_Verificacao before the check below.
                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // A follow-up batch query runs only when the reply raised no unresolved
                // inconformity and no verification code has been recorded yet, for example when
                // the reply held just a protocol.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    var consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }

        /// <summary>
        /// Situation is decided in layers: success by default, Inconformidade when any Codigo
        /// element exists, then overrides chosen by the last code read. Both the E10 branch and the
        /// InfNfse branch can issue a query for the same reply.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            //Elimina caracteres especiais (quebra) de linhas ou espaços em branco que invalida o documento
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument docRetorno = new XmlDocument();
            docRetorno.LoadXml(xmlRetorno);

            //Captura o protocolo
            if (docRetorno.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = docRetorno.GetElementsByTagName("Protocolo")[0].InnerText;
            //Captura a data de recebimento
            if (docRetorno.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(docRetorno.GetElementsByTagName("DataRecebimento")[0].InnerText);
            //Setar NFS inicialmente como processada com sucesso
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            //Captura mensagem de inconformidade
            if (docRetorno.GetElementsByTagName("Codigo").Count > 0)
            {
                //Setar NFS inicialmente como inconformidade
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string codigoInconformidade = string.Empty;
                string mensagemInconformidade = string.Empty;
                string correcao = string.Empty;

                // Codigo, Mensagem and Correcao are read by the same index, so the reply must list
                // them in matching order; a reply with fewer Mensagem elements than Codigo
                // elements throws here.
                for (int i = 0, c = docRetorno.GetElementsByTagName("Codigo").Count; i < c; i++)
                {
                    codigoInconformidade = docRetorno.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagemInconformidade = docRetorno.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    // Correcao is optional, so it is read only when the reply holds one at this
                    // index.
                    if (docRetorno.GetElementsByTagName("Correcao").Count > i)
                        correcao = docRetorno.GetElementsByTagName("Correcao")[i].InnerText;
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigoInconformidade, mensagemInconformidade, correcao);
                }

                //Processando lote sendo executando
                if (codigoInconformidade.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //Lote já existe, enviar uma consulta de lote apenas para certificar que o lote existe
                if (codigoInconformidade.Equals("E10") || codigoInconformidade.Equals("E010"))
                {
                    // This overwrites the accumulated error text, so a duplicate-batch reply is
                    // recorded as success and confirmed by the RPS query below.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    var consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }

            //Caso retorno do lote seja com as notas, orna a ler as notas e grava na base de dados
            if (docRetorno.GetElementsByTagName("InfNfse").Count > 0)
            {
                var consulta = new ConsultaNFSe();
                consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }

        /// <summary>
        /// The three Gerar_* calls after Gerar_Lista_tcRps attach their blocks to
        /// infDeclaracaoPrestacaoServico by assignment, so their return values are not needed here.
        /// </summary>
        private Serializacao.servico_nfse.EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            Serializacao.servico_nfse.EnviarLoteRpsEnvio enviarLoteRps = new Serializacao.servico_nfse.EnviarLoteRpsEnvio();
            Serializacao.servico_nfse.tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);
            Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDeclaracaoPrestacaoServico = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infDeclaracaoPrestacaoServico, nfse);
            Gerar_Prestador(infDeclaracaoPrestacaoServico, nfse);
            Gerar_Tomador(infDeclaracaoPrestacaoServico, nfse);

            return enviarLoteRps;
        }

        private Serializacao.servico_nfse.tcLoteRps Gerar_tcLoteRps(Serializacao.servico_nfse.EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new Serializacao.servico_nfse.tcLoteRps();

            string numLote = nfse.NumeroLote;
            nfse.NumeroLote = numLote.ToString();

            // Example: NumeroLote "15" gives Id "L15". The signer locates the LoteRps element
            // through this Id.
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", numLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numLote.ToString();
            enviarLoteRps.LoteRps.versao = "2.02";

            //CPF ou CNPJ da empresa que irá emitir a nota
            Serializacao.servico_nfse.tcCpfCnpj emitenteCPFCNPJ = new Serializacao.servico_nfse.tcCpfCnpj();
            emitenteCPFCNPJ.Item = nfse.Emi_CPF_CNPJ;
            // The issuer document is always tagged as Cnpj, whatever its length.
            emitenteCPFCNPJ.ItemElementName = Serializacao.servico_nfse.ItemChoiceType.Cnpj;
            enviarLoteRps.LoteRps.CpfCnpj = emitenteCPFCNPJ;

            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Matches the one-element ListaRps built in Gerar_Lista_tcRps.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        private Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(Serializacao.servico_nfse.tcLoteRps loteRps, CAD_NFSe nfse)
        {
            int numRps = ConversorHelper.Int(nfse.NumeroRPS);

            //Bloco do RPS
            loteRps.ListaRps = new Serializacao.servico_nfse.tcDeclaracaoPrestacaoServico[1];
            Serializacao.servico_nfse.tcDeclaracaoPrestacaoServico declaracaoPrestacaoServico = new Serializacao.servico_nfse.tcDeclaracaoPrestacaoServico();
            loteRps.ListaRps[0] = declaracaoPrestacaoServico;

            Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDeclaracaoPrestacaoServico = declaracaoPrestacaoServico.InfDeclaracaoPrestacaoServico = new Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico();
            // Example: an RPS number of 42 gives Id "R42", the reference for the
            // InfDeclaracaoPrestacaoServico signature.
            infDeclaracaoPrestacaoServico.Id = string.Format("R{0}", numRps.ToString());

            Serializacao.servico_nfse.tcInfRps rps = infDeclaracaoPrestacaoServico.Rps = new Serializacao.servico_nfse.tcInfRps();

            string serieRPS = nfse.SerieRPS;

            //Tentar converter o tipo do RPS, caso isso não seja possível, considerar o valor igual a 1 por padrão
            int tipoRPS = 1;
            // TryParse sets its out argument to 0 on failure, so the ternary restores the default
            // of 1. Convert.ToSByte throws for values above 127.
            tipoRPS = (int.TryParse(nfse.TipoRPS.ToString(), out tipoRPS)) ? tipoRPS : 1;

            rps.IdentificacaoRps = new Serializacao.servico_nfse.tcIdentificacaoRps
            {
                Numero = numRps.ToString(),
                Serie = serieRPS,
                Tipo = Convert.ToSByte(tipoRPS)
            };

            // Writes the number string used in the XML back to the entity, so both carry the same
            // text.
            nfse.NumeroRPS = numRps.ToString();
            rps.DataEmissao = DateTime.Now;

            //Bloco do RPS

            //Bloco do InfDeclaracaoPrestacaoServico           
            infDeclaracaoPrestacaoServico.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // XmlSerializer emits an optional element only when its Specified flag is true, so a
            // regime of 0 is left out of the XML.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDeclaracaoPrestacaoServico.RegimeEspecialTributacaoSpecified = true;
            //Optante do simples 1 - Sim | 2 - Não
            int optanteNacional = 2;
            // As with the RPS type, a failed parse would leave 0, so it falls back to 2 (not an
            // optant).
            optanteNacional = (int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteNacional)) ? optanteNacional : 2;
            infDeclaracaoPrestacaoServico.OptanteSimplesNacional = Convert.ToSByte(optanteNacional);
            infDeclaracaoPrestacaoServico.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);

            // Competencia and DataEmissao both take the moment the batch is built.
            infDeclaracaoPrestacaoServico.Competencia = rps.DataEmissao;
            rps.Status = 1;
            //Bloco do InfDeclaracaoPrestacaoServico

            return infDeclaracaoPrestacaoServico;
        }

        private Serializacao.servico_nfse.tcDadosServico Gerar_Servico(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            //Bloco do Servico
            Serializacao.servico_nfse.tcDadosServico servico = infDps.Servico = new Serializacao.servico_nfse.tcDadosServico();
            Serializacao.servico_nfse.tcValoresDeclaracaoServico valores = servico.Valores = new Serializacao.servico_nfse.tcValoresDeclaracaoServico();
            // Each amount is formatted with two decimals and parsed back, which rounds it to
            // cents; both steps use the current culture, so the round trip is consistent. Example:
            // 10.456 becomes 10.46.
            valores.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            valores.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            // Zero amounts get a false Specified flag, so those optional elements are omitted
            // rather than sent as 0.00.
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;
            valores.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            valores.ValorPisSpecified = nfse.PIS > 0;
            valores.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valores.ValorCofinsSpecified = nfse.Cofins > 0;
            valores.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            valores.ValorInssSpecified = nfse.INSS > 0;
            valores.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valores.ValorIrSpecified = nfse.IRRF > 0;
            valores.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valores.ValorCsllSpecified = nfse.CSLL > 0;
            valores.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0;

            // Any value other than "T" counts as the provider (2). The element is sent only when
            // ISS is withheld.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                //'T'-Tomador
                servico.ResponsavelRetencao = 1;
            }
            else
            {
                //'P'-Prestador
                servico.ResponsavelRetencao = 2;
            }
            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;

            // Only for this issuer municipality code does CodigoMunicipio follow the incidence
            // rule below; every other issuer sends its own code.
            if (nfse.Emi_Cod_MunicipioIBGE == 4321006)
            {
                servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            }
            else
            {
                servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            }
            //Novidades NFSe 2.02 => Lei complementar 157
            //Enviar o código da cidade do - cliente
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;

            //Bloco do Servico         
            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
            valores.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            valores.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS)); ;
            valores.ValorIssSpecified = true;
            valores.AliquotaSpecified = true;

            // For incidence "D" outside this municipality code, the rate is sent only for Simples
            // Nacional optants (value 1). This depends on Gerar_Lista_tcRps having already set
            // OptanteSimplesNacional.
            if (nfse.Emi_Cod_MunicipioIBGE != 4319604 && nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                valores.AliquotaSpecified = false;
                if (infDps.OptanteSimplesNacional == Convert.ToSByte(1))
                    valores.AliquotaSpecified = true;
            }

            valores.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0;
            // The conditional discount is fixed at zero, so its element is never emitted.
            valores.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0;

            // Example: "01.07" passes this check and "0107" throws.
            if (!nfse.Cod_Servico.Contains("."))
                throw new NFSeCustomException("Lista de Serv.LC 116/03 no formato inválido. Exemplo: 00.00");

            servico.ItemListaServico = nfse.Cod_Servico;
            int codCnae = 0;
            // CNAE is sent only when it parses to a positive integer; empty or non-numeric text
            // leaves the element out.
            if (int.TryParse(nfse.Emi_CNAE, out codCnae))
            {
                if (codCnae > 0)
                {
                    servico.CodigoCnae = codCnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            //Exibilidade ISS conforme ABRASF (1 - Exigivel 2 - Não incidência)

            int exibilidadeIss = 1;
            // A non-numeric nature of operation falls back to 1 (exigível), as the comment above
            // describes.
            exibilidadeIss = (int.TryParse(nfse.Emi_NaturezaOperacao, out exibilidadeIss)) ? exibilidadeIss : 1;

            servico.ExigibilidadeISS = Convert.ToSByte(exibilidadeIss);

            return servico;
        }

        private Serializacao.servico_nfse.tcIdentificacaoPrestador Gerar_Prestador(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            //Bloco do IdentificacaoPrestador
            Serializacao.servico_nfse.tcIdentificacaoPrestador prestador = infDps.Prestador = new Serializacao.servico_nfse.tcIdentificacaoPrestador();
            // Reuses the issuer CNPJ and municipal registration already placed in the batch
            // header, again always tagged as Cnpj.
            Serializacao.servico_nfse.tcCpfCnpj prestadorCPFCNPJ = new Serializacao.servico_nfse.tcCpfCnpj();
            prestadorCPFCNPJ.Item = nfse.Emi_CPF_CNPJ;
            prestadorCPFCNPJ.ItemElementName = Serializacao.servico_nfse.ItemChoiceType.Cnpj;
            prestador.CpfCnpj = prestadorCPFCNPJ;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            //Bloco do IdentificacaoPrestador

            return prestador;
        }

        private Serializacao.servico_nfse.tcDadosTomador Gerar_Tomador(Serializacao.servico_nfse.tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            //Bloco do Tomador
            Serializacao.servico_nfse.tcDadosTomador tomador = infDps.Tomador = new Serializacao.servico_nfse.tcDadosTomador();

            // Without a client document the IdentificacaoTomador block is left null and omitted.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                var identificacaoTomador = new Serializacao.servico_nfse.tcIdentificacaoTomador();
                var tomadorCPFCNPJ = new Serializacao.servico_nfse.tcCpfCnpj
                {
                    ItemElementName = (nfse.Cli_CPF_CNPJ.Count() > 11) ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                    Item = nfse.Cli_CPF_CNPJ
                };
                identificacaoTomador.CpfCnpj = tomadorCPFCNPJ;
                tomador.IdentificacaoTomador = identificacaoTomador;
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;
            Serializacao.servico_nfse.tcEndereco tomadorEnd = tomador.Endereco = new Serializacao.servico_nfse.tcEndereco();
            tomadorEnd.Endereco = nfse.Cli_Logradouro;

            // An empty street number is sent as "1" instead of being omitted.
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                tomadorEnd.Numero = nfse.Cli_Numero;
            else
                tomadorEnd.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                tomadorEnd.Complemento = nfse.Cli_Complemento;

            tomadorEnd.Bairro = nfse.Cli_Bairro;
            tomadorEnd.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            tomadorEnd.CodigoMunicipioSpecified = true;
            tomadorEnd.Uf = nfse.Cli_Estado;
            tomadorEnd.Cep = nfse.Cli_CEP;

            Serializacao.servico_nfse.tcContato contato = new Serializacao.servico_nfse.tcContato();

            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // For a semicolon-separated list, only the text before the first semicolon is
                // sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] emails = nfse.Cli_email.Split(';');
                    contato.Email = emails[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }

            // The contact block is attached even when neither phone nor e-mail was set.
            tomador.Contato = contato;

            return tomador;
        }
    }
}
