/*
 * Turns one CAD_NFSe record into a WebISS 2.02 EnviarLoteRpsEnvio batch, signs, validates and
 * transmits it, then updates the record's status from the answer. Transmitir_NFSe drives the
 * sequence: GeraLote fills the batch through the Gerar_ helpers, and XmlSerializer writes it to
 * the lote folder. The file is then reloaded, cleaned, signed, saved over the same file, checked
 * against the ABRASF and xmldsig schemas and sent through Transmissao. ProcessaRetorno reads the
 * answer and may hand off to ConsultaNFSe. Some helpers also write normalized values back into the
 * record, such as NumeroLote and NumeroRPS.
 */
using Evvavex.Serialization;
using Evvavex.Util;

using Jalritor.NFS_e;
using Jalritor.NFS_e.WebISS_2_02.Schemas;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.WebISS_2_02.Serializacao;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using static Jalritor.NFS_e.UtilNfse.XMLHelper;

namespace Jalritor.NFS_e.WebISS_2_02
{
    class TransmitirNFSe : Transmitir
    {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse) { }
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            EnviarLoteRpsEnvio enviarLoteRpsEnvio = GeraLote(nfse);
            //Salvar Requisição
            string nomeArquivoRequisicao = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The name combines NumeroNota and CodEmpresas, and FileMode.Create truncates an
            // existing file, so resending the same note for the same company overwrites the
            // earlier request.
            string requisicaoArquivo = path_Arquivos.NFSe_Lote + "\\" + nomeArquivoRequisicao;
            var s = new XmlSerializer(typeof(EnviarLoteRpsEnvio));
            var xml = (Stream)new FileStream(requisicaoArquivo, FileMode.Create);
            var sw = new StreamWriter(xml, Encoding.UTF8); s.Serialize(xml, enviarLoteRpsEnvio);
            xml.Close();
            //Assina Documento
            if (File.Exists(requisicaoArquivo)) {
                XmlDocument xmldoc3 = new XmlDocument();
                xmldoc3.PreserveWhitespace = false;
                xmldoc3.Load(requisicaoArquivo);

                // The serializer puts the xsd and xsi namespace declarations on the root. This
                // exact text, in this order with one space between them, is removed so they stay
                // out of the signed content. The root is then ChildNodes[1], because node 0 is the
                // XML declaration.
                xmldoc3.InnerXml = xmldoc3.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");

                //Remove os caraceteres especiaos da string
                TextoHelper.SubstituiCaracteresHTML(xmldoc3.ChildNodes[1].ChildNodes);

                // Names the elements handed to AssinarNFSe with the attribute name Id, whose
                // values (R{numero} and Lote{numero}) were set by Gerar_Lista_tcRps and
                // Gerar_tcLoteRps.
                var nodes = new List<string> { "InfDeclaracaoPrestacaoServico", "LoteRps" };
                var assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // The returned document replaces xmldoc3, so the save, validation and transmission
                // below all use the signed version.
                xmldoc3 = assinar.Assinar(xmldoc3, nodes, "Id");

                //Salva Requisição assinada
                xmldoc3.Save(requisicaoArquivo);

                //Validar XML
                ValidarXML(xmldoc3);

                // Transmission uses the same certificate that signed the document.
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.EnviarLoteRpsEnvio(xmldoc3);
                ProcessaRetorno(xmlRetorno, nfse, certificado);
                // The lot situation is queried only when the answer carried no error and no
                // verification code came back yet.
                if ((nfse.Situacao != TipoSituacaoNFSe.Inconformidade) && (string.IsNullOrEmpty(nfse.Codigo_Verificacao)))
                {
                    var conulta = new ConsultaNFSe();
                    conulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // An InfNfse element means the note is already in the answer, so it is fetched by RPS
            // and none of the status logic below runs.
            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                var conulta = new ConsultaNFSe();
                conulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                return;
            }

            if (xmlDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlDoc.GetElementsByTagName("Protocolo")[0].InnerText;

            if (xmlDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Success is the default and is replaced only when at least one Codigo element
            // appears.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string erro = string.Empty,
                       mensagem = string.Empty,
                       correcao = string.Empty;
                int j = 0;
                // Codigo and Mensagem are paired by position, and a missing Correcao gives an
                // empty correction. For example, codes E160 and E92 produce two lines joined by
                // NewLine.
                for (int i = xmlDoc.GetElementsByTagName("Codigo").Count; j < i; j++)
                {
                    erro = xmlDoc.GetElementsByTagName("Codigo")[j].InnerText;
                    mensagem = xmlDoc.GetElementsByTagName("Mensagem")[j].InnerText;
                    correcao = string.Empty;

                    if (xmlDoc.GetElementsByTagName("Correcao").Count > j)
                        correcao = xmlDoc.GetElementsByTagName("Correcao")[j].InnerText;

                    if (j > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erro, mensagem, correcao);
                }

                // erro keeps only the last code from the loop, so the final entry decides these
                // overrides. With E160 then E92, the record becomes Aguardando and the joined text
                // is replaced by the waiting message.
                if (erro.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // Nota duplicada
                if (erro.Equals("E10") || erro.Equals("E010"))
                {
                    // A duplicate-note code counts as success: the text is replaced and the
                    // existing NFS-e is fetched by RPS.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    var conulta = new ConsultaNFSe();
                    conulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }
        /// <summary>
        /// Validates against the ABRASF nfse 2.02 schema and the xmldsig core schema, both embedded
        /// resources, with the signature schema registered under an empty namespace string. It runs
        /// before Transmissao is created, so a failure raised here stops the send.
        /// </summary>
        private void ValidarXML(XmlDocument docXML)
        {
           
            List<SchemaXSD> schemaXSDs = new List<SchemaXSD>();
            schemaXSDs.Add(new SchemaXSD() { NameSpace = "http://www.abrasf.org.br/nfse.xsd", Xsd = Rec_XSD.nfse_v2_02});
            schemaXSDs.Add(new SchemaXSD() { NameSpace = "", Xsd = Rec_XSD.xmldsig_core_schema20020212 });

            XMLHelper.ValidarXML(docXML, schemaXSDs);
        }
        /// <summary>
        /// Fills the request in a fixed order: the lot header first, then the single RPS, whose
        /// infDps the remaining helpers complete with service, provider and taker data.
        /// </summary>
        private EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio enviarLoteRps = new EnviarLoteRpsEnvio();
            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);
            tcInfDeclaracaoPrestacaoServico infDps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infDps, nfse);
            Gerar_Prestador(infDps, nfse);
            Gerar_Tomador(infDps, nfse);
            return enviarLoteRps;
        }
        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            //Removendo Codigo de filial/serie do numero lote                       
            string novonumero = string.Empty;
            // Keeps the first two characters and everything from index 8, dropping characters 2 to
            // 7; for example, "12ABCDEF345" becomes "12345". NumeroLote needs at least 8
            // characters or Substring throws. The result is written back, so building a lot twice
            // from the same record cuts it again.
            novonumero = novonumero = nfse.NumeroLote.Substring(0, 2) + nfse.NumeroLote.Substring(8);
            nfse.NumeroLote = novonumero.ToString();

            // This Id is the attribute the signing step looks up for LoteRps.
            enviarLoteRps.LoteRps.Id = string.Format("Lote{0}", novonumero.ToString());
            enviarLoteRps.LoteRps.NumeroLote = novonumero.ToString();
            enviarLoteRps.LoteRps.versao = "2.02";

            tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();
            tcCpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            // The issuer document is always tagged Cnpj, whatever its length.
            tcCpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            enviarLoteRps.LoteRps.CpfCnpj = tcCpfCnpj;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Matches the one-element ListaRps built in Gerar_Lista_tcRps.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }
        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The converted number's decimal text is reused for the Id, the Numero and
            // nfse.NumeroRPS, so all three agree.
            int numero = Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS);

            loteRps.ListaRps = new tcDeclaracaoPrestacaoServico[1];
            tcDeclaracaoPrestacaoServico dps = new tcDeclaracaoPrestacaoServico();
            loteRps.ListaRps[0] = dps;

            tcInfDeclaracaoPrestacaoServico infDps = dps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            infDps.Id = string.Format("R{0}", numero.ToString());

            tcInfRps infRps = infDps.Rps = new tcInfRps();

            // Tipo falls back to 1 when TipoRPS does not parse, and Convert.ToSByte throws for
            // values outside -128 to 127.
            infRps.IdentificacaoRps = new tcIdentificacaoRps
            {
                Numero = numero.ToString(),                
                Serie = nfse.SerieRPS,
                Tipo = int.TryParse(nfse.TipoRPS.ToString(), out int tipoRPS) ? Convert.ToSByte(tipoRPS) : Convert.ToSByte(1)
            };

            nfse.NumeroRPS = numero.ToString();

            // The emission date is the moment of generation, not a date from the record, and
            // Competencia takes the same value.
            infRps.DataEmissao = DateTime.Now;

            // The regime is always assigned but emitted only when positive, so 0 leaves the
            // element out.
            infDps.RegimeEspecialTributacao = Convert.ToSByte(Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            if (Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDps.RegimeEspecialTributacaoSpecified = true;

            // Falls back to 2 when the field is not numeric; Gerar_Servico later compares this
            // value with 1.
            infDps.OptanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out int optanteSimples) ? Convert.ToSByte(optanteSimples) : Convert.ToSByte(2);

            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
          
            infDps.Competencia = infRps.DataEmissao;
            infRps.Status = 1;

            return infDps;
        }
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcDadosServico servico = infDps.Servico = new tcDadosServico();

            tcValoresDeclaracaoServico valoresServico = servico.Valores = new tcValoresDeclaracaoServico();
            // Each amount is formatted with "0.00" and parsed back, rounding to two places under
            // the current culture. For example, 10.456 becomes "10.46" and then 10.46. Optional
            // amounts set their Specified flag only when positive, so zero values stay out of the
            // XML.
            valoresServico.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos)); ;

            valoresServico.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            valoresServico.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0 ? true : false;

            valoresServico.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            valoresServico.ValorPisSpecified = nfse.PIS > 0 ? true : false;

            valoresServico.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valoresServico.ValorCofinsSpecified = nfse.Cofins > 0 ? true : false;

            valoresServico.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            valoresServico.ValorInssSpecified = nfse.INSS > 0 ? true : false;

            valoresServico.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valoresServico.ValorIrSpecified = nfse.IRRF > 0 ? true : false;

            valoresServico.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valoresServico.ValorCsllSpecified = nfse.CSLL > 0 ? true : false;

            valoresServico.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            valoresServico.OutrasRetencoesSpecified = valoresServico.OutrasRetencoes > 0;

            // ResponsavelRetencao is 1 for "T" and 2 otherwise, but it is sent only when some ISS
            // is withheld.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
                servico.ResponsavelRetencao = 1;
            else
                servico.ResponsavelRetencao = 2;
            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0 ? true : false;

            servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            // Incidence "D" uses the issuer's municipality; any other value uses
            // CodCidadeIBGEIncidenciaISSQN.
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;

            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            valoresServico.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            valoresServico.ValorIssSpecified = true;

            valoresServico.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            valoresServico.AliquotaSpecified = true;
            // With incidence "D" the rate is omitted unless the issuer is a Simples Nacional
            // optant (value 1); every other case sends it.
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                valoresServico.AliquotaSpecified = false;
                if (infDps.OptanteSimplesNacional == 1)
                    valoresServico.AliquotaSpecified = true;
            }

            valoresServico.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            valoresServico.DescontoIncondicionadoSpecified = valoresServico.DescontoIncondicionado > 0 ? true : false;

            // The conditional discount is fixed at 0, so its flag is always false and the element
            // never appears.
            valoresServico.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            valoresServico.DescontoCondicionadoSpecified = valoresServico.DescontoCondicionado > 0 ? true : false;

            // Dots are stripped, so "01.07" becomes "0107".
            servico.ItemListaServico = nfse.Cod_Servico.Replace(".", "");

            int codServico = 0;
            // The CNAE is sent only when it parses to a positive integer.
            if (int.TryParse(nfse.Emi_CNAE, out codServico)) {
                if (codServico > 0) {
                    servico.CodigoCnae = codServico;
                    servico.CodigoCnaeSpecified = true;
                }
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);
            // Falls back to 1 when Emi_NaturezaOperacao is not numeric.
            servico.ExigibilidadeISS = int.TryParse(nfse.Emi_NaturezaOperacao, out int naturezaOperacao) ? Convert.ToSByte(naturezaOperacao) : Convert.ToSByte(1);            
            
            return servico;
        }
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infDps.Prestador = new tcIdentificacaoPrestador();
            tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();
            tcCpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            tcCpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            prestador.CpfCnpj = tcCpfCnpj;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infDps.Tomador = new tcDadosTomador();
            // The identification is omitted when no document is on file. More than 11 characters
            // marks it as a CNPJ, otherwise a CPF, so punctuation in the stored value changes the
            // choice.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador()
                {
                    CpfCnpj = new tcCpfCnpj() { ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Cli_CPF_CNPJ }
                };
            }
            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco endereco = tomador.Endereco = new tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;
            // An empty number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;
            endereco.Uf = nfse.Cli_Estado;
            endereco.Cep = nfse.Cli_CEP;

            tcContato tcContato = new tcContato();
            // Removes parentheses, hyphens and underscores but keeps spaces: "(11) 9999-0000"
            // becomes "11 99990000".
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                tcContato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Only the text before the first semicolon is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] emails = nfse.Cli_email.Split(';');
                    tcContato.Email = emails[0];
                }
                else
                    tcContato.Email = nfse.Cli_email;
            }

            // The contact is attached even when neither phone nor email was set.
            tomador.Contato = tcContato;

            return tomador;
        }
    }
}
