/*
 * Turns one CAD_NFSe record into a signed single-RPS batch, sends it, and writes the outcome back
 * onto the same record. GeraLote builds the EnviarLoteRpsEnvio object tree, which is serialized to
 * disk, reloaded, cleaned of HTML characters, signed on the elements carrying Id attributes, saved
 * again and handed to Transmissao. ProcessaRetorno reads the reply into the record's protocol,
 * date, status and message fields and may start follow-up queries through ConsultaNFSe. Batch
 * generation also rewrites nfse.NumeroLote and nfse.NumeroRPS, so the record is changed even if
 * sending later fails.
 */
using Evvavex.Cryptography;
using Jalritor.NFS_e.Abase_2_01.Serializacao.servico_nfse;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;

namespace Jalritor.NFS_e.Abase_2_01
{
    internal class TransmitirNFSe : Transmitir
    {
        /// <summary>
        /// The service configuration goes to the base constructor; it is later read back as
        /// _servicoNfse when the Transmissao is created.
        /// </summary>
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse) { }

        /// <summary>
        /// Steps must run in this order: the XML is written and closed before it is reloaded,
        /// signed after the character cleanup so the signature covers the final text, and saved
        /// before sending. For NumeroNota 123 and CodEmpresas 5 the file is nfse_lote_123_5.xml.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            //Gerar o lote de envio
            var enviarLoteRps = GeraLote(nfse);

            //Nomear Arquivo e gravar em disco para validar com o XSD
            var nomeArquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The folder and file name are joined with a backslash, so the path is Windows-style.
            var localArquivo = path_Arquivos.NFSe_Lote + "\\" + nomeArquivo;

            //Realizar a serialização do lote preenchido para XML
            var serializer = new XmlSerializer(typeof(EnviarLoteRpsEnvio));
            // FileMode.Create truncates any earlier file of the same name, so a resend overwrites
            // the previous batch.
            Stream writer = new FileStream(localArquivo, FileMode.Create);
            var file = new StreamWriter(writer, Encoding.UTF8);

            serializer.Serialize(writer, enviarLoteRps);
            // Closing the stream flushes the serialized XML; without it the Load below could read
            // an incomplete file.
            writer.Close();

            // If the file is not on disk, nothing is signed or sent and the record's status stays
            // as it was.
            if (File.Exists(localArquivo))
            {
                var xmlDocument = new XmlDocument();
                xmlDocument.PreserveWhitespace = false;
                xmlDocument.Load(localArquivo);

                // Index 0 is the XML declaration the serializer writes, so index 1 is the root
                // element, and the cleanup runs over its children.
                TextoHelper.SubstituiCaracteresHTML(xmlDocument.ChildNodes[1].ChildNodes);

                //Assina
                var listElement = new List<string> { "InfDeclaracaoPrestacaoServico", "LoteRps" };
                // Both listed elements are signed by their Id attribute, whose values come from
                // Gerar_Lista_tcRps ("R" plus the RPS number) and Gerar_tcLoteRps ("L" plus the
                // batch number).
                var assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmlDocument = assinar.Assinar(xmlDocument, listElement, "Id");

                //Salva no HD
                xmlDocument.Save(localArquivo);

                //Envia
                var trans = new Transmissao(_servicoNfse, certificado);
                // The reply is raw XML text and goes straight to ProcessaRetorno.
                var result = trans.EnviarLoteRpsEnvio(xmlDocument);

                //Processa o retorno do Envio
                ProcessaRetorno(result, nfse, certificado);

                //Consulta se não veio o código de verificação
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade
                    && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    // Runs when the reply left no verification code and no error outcome, for
                    // example after E92 set Aguardando, so the batch is queried again.
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }

        /// <summary>
        /// The status is first set to success and is then overridden by error codes. Protocolo and
        /// DataRecebimento are read when present, whatever the outcome. Tags are looked up anywhere
        /// in the document, ignoring namespaces and nesting.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // Special characters are stripped before parsing, because LoadXml throws on text that
            // is not well-formed XML.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            var doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            if (doc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = doc.GetElementsByTagName("Protocolo")[0].InnerText;
            // Convert.ToDateTime parses with the current culture.
            if (doc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(doc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            //Define como processado com sucesso
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            //Verifica se possui algum erro
            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                // Any Codigo element in the reply marks the note as Inconformidade, even if other
                // parts look successful.
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string codigo = string.Empty, mensagem = string.Empty, correcao = string.Empty;

                // The i-th Codigo is paired with the i-th Mensagem and Correcao. SituacaoInfo is
                // appended to and not reset, so earlier text stays in front. After the loop,
                // codigo holds only the last code.
                for (int i = 0, limit = doc.GetElementsByTagName("Codigo").Count; i < limit; i++)
                {
                    codigo = doc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;

                    // Correcao is optional. An index past the end of the list gives null, and the
                    // correction stays empty.
                    if (doc.GetElementsByTagName("Correcao").Count > 0 && doc.GetElementsByTagName("Correcao")[i] != null)
                        correcao = doc.GetElementsByTagName("Correcao")[i].InnerText;

                    // A newline goes between entries, e.g. two errors give "Erro:E1 | Mensagem:… |
                    // Correção:" then a new line with the second.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    //Dados do erro
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                //Verifica se o último erro foi o E92.
                if (codigo.Equals("E92"))
                {
                    // E92 is checked only as the last code. It replaces the accumulated error text
                    // with a waiting message.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //Verifica se é erro dá E10 quer os dados no sistema da prefeitura estão corretos
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    // E10 or E010 as the last code turns the note back into success. It then
                    // queries by RPS to fetch the note's data.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    //Realiza a consulta
                    new ConsultaNFSe().Consultar(nfse, certificado,
                        TipoServicoNFSe.Servico_consultar_nfse_rps);
                }

            }

            //Caso for aprovado segue o processo normal e realiza a acosulta da NFSe
            if (doc.GetElementsByTagName("InfNfse").Count > 0)
            {
                // A reply with InfNfse triggers a query by RPS. If the last code was also E10, the
                // note is queried twice.
                new ConsultaNFSe().Consultar(nfse, certificado,
                    TipoServicoNFSe.Servico_consultar_nfse_rps);
            }

        }

        //Gera o lote com as o tags de ENVIO
        private EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            // The lot is created first because ListaRps hangs off it. Service, provider and
            // customer are then attached to the single InfDeclaracaoPrestacaoServico, and the root
            // holds the whole tree.
            var enviarLoteRps = new EnviarLoteRpsEnvio();

            var LoteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);

            var infRps = Gerar_Lista_tcRps(LoteRps, nfse);

            Gerar_Servico(infRps, nfse);

            Gerar_Prestador(infRps, nfse);

            Gerar_Tomador(infRps, nfse);

            return enviarLoteRps;
        }

        //Gerar lote de ENVIO
        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            // Keeps the first two characters and everything from index 8 onward, e.g. "1234567890"
            // becomes "1290". Values shorter than 8 characters throw. The result is written back
            // to nfse, so a second call would shorten it again.
            nfse.NumeroLote = nfse.NumeroLote.Substring(0, 2) + nfse.NumeroLote.Substring(8);

            // With the example above the Id is "L1290", one of the values the signature refers to.
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", nfse.NumeroLote);
            enviarLoteRps.LoteRps.NumeroLote = nfse.NumeroLote;
            enviarLoteRps.LoteRps.versao = "2.01";
            var cnpj = new tcCpfCnpj();
            cnpj.Item = nfse.Emi_CPF_CNPJ;
            // The issuer's document is always tagged as CNPJ, whatever its length.
            cnpj.ItemElementName = ItemChoiceType.Cnpj;
            enviarLoteRps.LoteRps.CpfCnpj = cnpj;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Must equal the single element created in ListaRps.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The converted number is used for the Id and Numero. It is also written back to
            // nfse.NumeroRPS, so the record matches what was sent.
            var rps = ConversorHelper.Int(nfse.NumeroRPS);

            //Lista de Rps (Mas será gerado apenas 1)
            var tcDeclaracaoPrestacaoServico = loteRps.ListaRps = new tcDeclaracaoPrestacaoServico[1];
            tcDeclaracaoPrestacaoServico[0] = new tcDeclaracaoPrestacaoServico();

            //tcRps
            var infDeclaracaoPrestacaoServico = tcDeclaracaoPrestacaoServico[0].InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            // For RPS 42 the Id is "R42".
            infDeclaracaoPrestacaoServico.Id = string.Format("R{0}", rps);

            var infDps = infDeclaracaoPrestacaoServico.Rps = new tcInfRps();
            var serieRPS = nfse.SerieRPS;
            var tipoRPS = 1;
            // TryParse sets its out value to 0 on failure, so the ternary restores the default 1
            // for a type that is not numeric.
            tipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out tipoRPS) ? tipoRPS : 1;
            infDps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = rps.ToString(),
                Serie = serieRPS,
                Tipo = Convert.ToSByte(tipoRPS)
            };
            nfse.NumeroRPS = rps.ToString();
            // DataEmissao is the local clock at build time, and Competencia copies it below.
            infDps.DataEmissao = DateTime.Now;

            // The value is always set, but the Specified flag makes XmlSerializer omit the element
            // when it is 0.
            infDeclaracaoPrestacaoServico.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDeclaracaoPrestacaoServico.RegimeEspecialTributacaoSpecified = true;
            var optanteSimplesNacional = 2;
            // An option that is not numeric falls back to 2.
            optanteSimplesNacional =
                int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimplesNacional) ? optanteSimplesNacional : 2;
            infDeclaracaoPrestacaoServico.OptanteSimplesNacional = Convert.ToSByte(optanteSimplesNacional);

            infDeclaracaoPrestacaoServico.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            infDeclaracaoPrestacaoServico.Competencia = infDps.DataEmissao;

            infDps.Status = 1; //Normal = 1, Cancelado = 2

            infDeclaracaoPrestacaoServico.OutrasInformacoes = nfse.MensagemAdicional;

            return infDeclaracaoPrestacaoServico;
        }

        //tcDadosServico
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            // Each monetary value is formatted to two decimals and parsed back, so 10.456 becomes
            // 10.46. Both steps use the current culture, so they round-trip. Optional amounts get
            // their Specified flag only when positive, so zero amounts are left out of the XML.
            var servico = infDps.Servico = new tcDadosServico();

            //atVendaBensServicos* Tipo
            var valores = servico.Valores = new tcValoresDeclaracaoServico();
            valores.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));

            //ValorDeducoes* Valor total das deduções quando cabível (aproximadamente o material utilizado no serviço).
            valores.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;

            //ValorPis* Valor do PIS quando retido.
            valores.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            valores.ValorPisSpecified = nfse.PIS > 0;

            //ValorCofins* Valor do COFINS quando retido.
            valores.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valores.ValorCofinsSpecified = nfse.Cofins > 0;

            //ValorInss* Valor do INSS quando retido.
            valores.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            valores.ValorInssSpecified = nfse.INSS > 0;

            //ValorIr* Valor do IR quando retido.
            valores.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valores.ValorIrSpecified = nfse.IRRF > 0;

            //ValorCsll* Valor do CSLL quando retido.
            valores.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valores.ValorCsllSpecified = nfse.CSLL > 0;

            //OutrasRetencoes Valor total das outras retenções.
            valores.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            // This test uses the rounded value, so 0.004 becomes 0.00 and the element is left out.
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0;

            //ResponsavelRetencao informar 1 se o tomador for responsável pela retenção, caso contrário 2
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                servico.ResponsavelRetencao = 1;
            }
            else
            {
                servico.ResponsavelRetencao = 2;
            }
            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;

            servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;

            // "D" (any case) uses the issuer's municipality; any other value uses
            // CodCidadeIBGEIncidenciaISSQN.
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;

            servico.MunicipioIncidenciaSpecified = true;
            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
            valores.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));

            valores.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));

            // ISS value and rate are always emitted, even when zero.
            valores.ValorIssSpecified = true;
            valores.AliquotaSpecified = true;

            valores.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0;
            // The conditional discount is always 0, so its Specified flag is false and it is never
            // emitted.
            valores.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0;

            //ItemListaServico*

            if (!nfse.Cod_Servico.Contains("."))
                throw new NFSeCustomException("Lista de Serv.LC 116/03 no formato inválido. Exemplo: 00.00");
            // The only format check is that a dot is present, as in "14.01".
            servico.ItemListaServico = nfse.Cod_Servico;

            //CodigoCnae  Código CNAE do Prestador do serviço.
            var cnaeInt = 0;
            // CNAE is emitted only when it parses as an integer above zero.
            if (int.TryParse(nfse.Emi_CNAE, out cnaeInt))
            {
                if (cnaeInt > 0)
                {
                    servico.CodigoCnae = cnaeInt;
                    servico.CodigoCnaeSpecified = true;
                }
            }

            //CodigoTributacaoMunicipio  Código de Tributação do ISSQN no município
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                // Set only for a non-empty code. The Specified-style flag is not used here.
                servico.CodigoTributacaoMunicipio = ConversorHelper.Int(nfse.Cod_TributacaoMunicipio);
            }

            //Dicriminação dos serviços
            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            //ExigibilidadeISS*    Exigibilidade do ISS
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao)) throw new NFSeCustomException("Código da Natureza de Operação não informada.");
            // The nature of operation must be non-empty. A non-numeric value still falls back to
            // exigibility 1.
            var exigibilidade = 1;
            exigibilidade = int.TryParse(nfse.Emi_NaturezaOperacao, out exigibilidade) ? exigibilidade : 1;
            servico.ExigibilidadeISS = Convert.ToSByte(exigibilidade);

            return servico;
        }

        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            //Prestador* Dados do Prestador DadosPrestador Tipo
            var prestador = infDps.Prestador = new tcIdentificacaoPrestador();
            // Repeats the issuer's CNPJ and municipal registration already sent in the lot header.
            var cpfCnpj = new tcCpfCnpj();
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            cpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            prestador.CpfCnpj = cpfCnpj;
                        
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;


            return prestador;
        }

        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            //Tomador* Dados do cliente *tcCpfCnpj
            var tomador = infDps.Tomador = new tcDadosTomador();
            // Without a customer document, the identification block is left out and only name,
            // address and contact are sent.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                // The type is chosen by character count, not digit count. "12345678901" (11) goes
                // as CPF, while a formatted "123.456.789-01" (14) goes as CNPJ.
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        //Se o documento do cliente tiver mais de 11, enviar como CNPJ
                        ItemElementName = ((nfse.Cli_CPF_CNPJ).Count() > 11) ? Serializacao.servico_nfse.ItemChoiceType.Cnpj : Serializacao.servico_nfse.ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            //RazaoSocial Razão Social ou Nome do Tomador.
            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            // A missing street number becomes "1". The complement is set only when present, and
            // CodigoMunicipioSpecified is always true.
            var endereco = tomador.Endereco = new tcEndereco();

            //Logradouro EnderecoInformado Logradouro onde o serviço foi prestado.
            endereco.Endereco = nfse.Cli_Logradouro;

            //NumeroEndereco EnderecoInformado Número onde o serviço foi prestado.
            if (!string.IsNullOrEmpty(nfse.Cli_Numero)) endereco.Numero = nfse.Cli_Numero;
            else endereco.Numero = "1";

            //ComplementoEndereco EnderecoInformado  Complemento do endereço.
            if (!string.IsNullOrEmpty(nfse.Cli_Complemento)) endereco.Complemento = nfse.Cli_Complemento;

            //Bairro Bairro* Bairro onde o serviço foi prestado.
            endereco.Bairro = nfse.Cli_Bairro;

            //CodigoMunicipio EnderecoInformado Código do município onde o serviço foi prestado
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;

            //Uf EnderecoInformado  Estado onde o serviço foi prestado.
            endereco.Uf = nfse.Cli_Estado;

            //Cep EnderecoInformado  CEP onde o serviço foi prestado
            endereco.Cep = nfse.Cli_CEP;

            //Telefone e email
            var contato = new tcContato();

            //Telefone InformacoesContato Telefone
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone)) contato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);

            //Email InformacoesContato Email
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                if (nfse.Cli_email.Contains(";"))
                {
                    var emailSplit = nfse.Cli_email.Split(';');
                    contato.Email = emailSplit[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }

            //adiciona o contato ao tomador
            tomador.Contato = contato;

            // The contact block is attached even when both fields are empty. The phone loses "(",
            // ")", "-" and "_", so "(11) 1234-5678" becomes "11 12345678", with the space kept.
            return tomador;
        }
    }
}
