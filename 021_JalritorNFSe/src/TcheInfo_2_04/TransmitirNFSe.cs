/*
 * Issues a service invoice by turning a CAD_NFSe into a GerarNfseEnvio request, writing it to the
 * lot folder, signing and schema-validating it, and sending it. It then reads the reply back into
 * the same CAD_NFSe. GeraLote runs in a fixed order: the token check first, then Gerar_RPS, which
 * creates the Rps and returns its inner declaration. Gerar_Servico, Gerar_Prestador and
 * Gerar_Tomador each attach their part to that declaration. The nfse is changed along the way:
 * NumeroRPS is rewritten while building, and status, protocol and messages come from the reply.
 * When the reply warrants it, ConsultaNFSe is called to query the note by RPS.
 */
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.TcheInfo_2_04.Schemas;
using Jalritor.NFS_e.TcheInfo_2_04.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using static Jalritor.NFS_e.UtilNfse.XMLHelper;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.TcheInfo_2_04
{
    class TransmitirNFSe : Transmitir
    {

        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
           : base(servicoNfse)
        {
        }

        /// <summary>
        /// Unlike the cancellation flow, the lot file is kept after sending.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region Gerar o XML de Envio
            //Gerar o XML de Lote
            GerarNfseEnvio gerarNfseEnvio = GeraLote(nfse);
            string NomeArquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string complemento = path_Arquivos.NFSe_Lote + "\\" + NomeArquivo;
            XmlSerializer s = new XmlSerializer(typeof(GerarNfseEnvio));
            Stream x = new FileStream(complemento, FileMode.Create);
            StreamWriter streamWriter = new StreamWriter(x, System.Text.Encoding.UTF8);
            s.Serialize(x, gerarNfseEnvio);
            x.Close();
            #endregion Gerar o XML de Envio

            if (File.Exists(complemento))
            {
                #region Mudar caractetes

                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(complemento);
                
                // ChildNodes[1] is the root element, because XmlSerializer writes the XML
                // declaration as the document's first node.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                #endregion Mudar caractetes

                #region Assinar
                // Only the declaration element is signed, not the GerarNfseEnvio wrapper.
                List<string> tags = new List<string>()
                {
                    "InfDeclaracaoPrestacaoServico"
                };

                AssinarNFSe assinarNfse = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);

                xmlDoc = assinarNfse.Assinar(xmlDoc, tags, "");

                xmlDoc.Save(complemento);
                #endregion Assinar

                // Validation runs on the signed document, so the Signature element is checked
                // against the signature schema too. It runs before transmission but after the file
                // was saved.
                ValidarXML(xmlDoc);

                #region Transmitir
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.EnviarLoteRpsEnvio(xmlDoc, nfse);
                #endregion Transmitir

                #region Processar Retorno
                ProcessaRetorno(xmlRetorno, nfse, certificado);
                #endregion Processar Retorno

                // When no error came back and no verification code was filled in, the note is
                // queried by RPS. Trace: a reply with InfNfse already triggers one query in
                // ProcessaRetorno; if Codigo_Verificacao is still empty afterwards, a second query
                // runs here.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    var consNFSe = new ConsultaNFSe();

                    consNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }

        /// <summary>
        /// Status starts as success and becomes Inconformidade when any Codigo appears. The E92 and
        /// E10/E010 checks look only at the code left from the last loop pass. Trace: codes E01
        /// then E92 end as Aguardando, while E92 then E01 end as Inconformidade.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            if (doc.GetElementsByTagName("Protocolo").Count > 0) nfse.NumeroProtocolo = doc.GetElementsByTagName("Protocolo")[0].InnerText;
            // Convert.ToDateTime throws when the received date text cannot be parsed.
            if (doc.GetElementsByTagName("DataRecebimento").Count > 0) nfse.DataRecebimento = Convert.ToDateTime(doc.GetElementsByTagName("DataRecebimento")[0].InnerText);


            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                var codigo = string.Empty;
                var mensagem = string.Empty;
                var correcao = string.Empty;
                int QtdMsg = doc.GetElementsByTagName("Codigo").Count;
                for (int nMsg = 0; nMsg < QtdMsg; nMsg++)
                {

                    codigo = doc.GetElementsByTagName("Codigo")[nMsg].InnerText;
                    mensagem = doc.GetElementsByTagName("Mensagem")[nMsg].InnerText;
                    correcao = string.Empty;

                    // Correcao is looked up as a sibling of this Codigo under the same parent, so
                    // a message without one gets an empty correction.
                    XmlNode noCorrecao = doc.GetElementsByTagName("Codigo")[nMsg].ParentNode?["Correcao"];
                    if (noCorrecao != null)
                        correcao = noCorrecao.InnerText;


                    // Messages are appended to the existing SituacaoInfo, separated by new lines.
                    if (nMsg > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }



                // This replaces all of the accumulated error text with the waiting message.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }


                // Both spellings are treated as success, which also discards the error text and
                // queries the note at once.
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);

                }

            }


            // A returned InfNfse triggers a query whatever status was set above.
            if (doc.GetElementsByTagName("InfNfse").Count > 0)
            {
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }

        /// <summary>
        /// Two schemas are supplied: the service namespace schema, and the signature schema
        /// registered under an empty namespace.
        /// </summary>
        private void ValidarXML(XmlDocument docXML)
        {
            List<SchemaXSD> xsds = new List<SchemaXSD>();

            xsds.Add(new SchemaXSD()
            {
                NameSpace = "http://www.abrasf.org.br/nfse.xsd",
                Xsd = Rec_XSD.nfse
            });

            xsds.Add(new SchemaXSD()
            {
                NameSpace = "",
                Xsd = Rec_XSD.xmldsig_core_schema20020212
            });

            XMLHelper.ValidarXML(docXML, xsds);
        }

        private GerarNfseEnvio GeraLote(CAD_NFSe nfse)
        {
            #region Validar XML
            // Runs before any part of the request is built, so a missing token stops the process
            // early.
            ValidaDadosNota(nfse);
            #endregion Validar XML

            #region LoteRps
            GerarNfseEnvio gerarNfseEnvio = new GerarNfseEnvio();
            tcInfDeclaracaoPrestacaoServico infDps = Gerar_RPS(gerarNfseEnvio, nfse);
            Gerar_Servico(infDps, nfse);
            Gerar_Prestador(infDps, nfse);
            Gerar_Tomador(infDps, nfse);
            #endregion LoteRps

            return gerarNfseEnvio;
        }

        private void ValidaDadosNota(CAD_NFSe nfse)
        {
            // The token is demanded only when the service configuration asks for it.
            if (_servicoNfse.SolicitarTokenEmpresa && string.IsNullOrEmpty(nfse.TokenNFSeEmpresa))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o Token no cadastro da empresa emissora da NFSe.");
        }

        private tcInfDeclaracaoPrestacaoServico Gerar_RPS(GerarNfseEnvio gerarNfseEnvio, CAD_NFSe nfse)
        {
            #region LoteRps
            // The converted number is also written back to nfse.NumeroRPS below, so the record
            // keeps the same text that is sent.
            int NumeroRPS = ConversorHelper.Int(nfse.NumeroRPS);
            tcDeclaracaoPrestacaoServico rps = gerarNfseEnvio.Rps = new tcDeclaracaoPrestacaoServico();
            tcInfDeclaracaoPrestacaoServico infDeps = rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            tcInfRps infRps = infDeps.Rps = new tcInfRps();
            var serieRPS = nfse.SerieRPS;
            
            int x = 1;
            // TipoRPS text that is not numeric falls back to type 1.
            x = int.TryParse(nfse.TipoRPS.ToString(), out x) ? x : 1;
            
            infRps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = NumeroRPS.ToString(),
                Serie = serieRPS,
                Tipo = Convert.ToSByte(x)
            };

            nfse.NumeroRPS = NumeroRPS.ToString();
            // The current time is both the emission date and, below, the competence date.
            infRps.DataEmissao = DateTime.Now;
            infDeps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // The value is always assigned, but the element is emitted only when greater than
            // zero.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0) infDeps.RegimeEspecialTributacaoSpecified = true;
            x = 2;
            // Non-numeric OptanteSimplesNacional text falls back to 2.
            x = int.TryParse(nfse.Emi_OptanteSimplesNacional, out x) ? x : 2;
            infDeps.OptanteSimplesNacional = Convert.ToSByte(x);
            infDeps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            infDeps.Competencia = infRps.DataEmissao;
            infRps.Status = 1;

            return infDeps;
            #endregion LoteRps
        }

        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            #region Servico
            // Each amount is rounded to two places by formatting with "0.00" and parsing back;
            // both steps use the current culture. Example: 10.456 becomes "10.46" and then 10.46.
            tcDadosServico dadosServico = infDps.Servico = new tcDadosServico();
            tcValoresDeclaracaoServico Vl_Servico = dadosServico.Valores = new tcValoresDeclaracaoServico();
            Vl_Servico.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            Vl_Servico.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            // Optional amounts are emitted only when the source value is above zero.
            Vl_Servico.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0 ? true : false;
            Vl_Servico.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            Vl_Servico.ValorPisSpecified = nfse.PIS > 0 ? true : false;
            Vl_Servico.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            Vl_Servico.ValorCofinsSpecified = nfse.Cofins > 0 ? true : false;
            Vl_Servico.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            Vl_Servico.ValorInssSpecified = nfse.INSS > 0 ? true : false;
            Vl_Servico.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            Vl_Servico.ValorIrSpecified = nfse.IRRF > 0 ? true : false;
            Vl_Servico.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            Vl_Servico.ValorCsllSpecified = nfse.CSLL > 0 ? true : false;
            Vl_Servico.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            // This flag tests the rounded value, while the others test the raw value. So 0.004
            // here is omitted, whereas a PIS of 0.004 would be sent as 0.00.
            Vl_Servico.OutrasRetencoesSpecified = Vl_Servico.OutrasRetencoes > 0 ? true : false;

            // "T" in any case gives 1; anything else gives 2.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                dadosServico.ResponsavelRetencao = 1;
            }
            else
            {
                dadosServico.ResponsavelRetencao = 2;
            } 

            // The responsible party is emitted only when ISS is retained.
            dadosServico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0 ? true : false;
            dadosServico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            // "D" means the issuer's own city; otherwise the separately stored incidence city code
            // is used.
            dadosServico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            dadosServico.MunicipioIncidenciaSpecified = true;
            dadosServico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            Vl_Servico.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            Vl_Servico.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            Vl_Servico.ValorIssSpecified = true;
            Vl_Servico.AliquotaSpecified = true;

            // Inside the issuer's city the rate is omitted, unless the issuer opts for Simples
            // Nacional (1) or ISS is not retained (2). So only a retained, non-optant service
            // inside the city leaves it out.
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                Vl_Servico.AliquotaSpecified = false; // qdo for dentro do municipio deve ser false
                if (infDps.OptanteSimplesNacional == 1 || dadosServico.IssRetido == Convert.ToSByte(2))
                    Vl_Servico.AliquotaSpecified = true; // a excessão

            }

            Vl_Servico.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            Vl_Servico.DescontoIncondicionadoSpecified = Vl_Servico.DescontoIncondicionado > 0 ? true : false;
            // The conditional discount is always 0, so its element is never emitted.
            Vl_Servico.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            Vl_Servico.DescontoCondicionadoSpecified = Vl_Servico.DescontoCondicionado > 0 ? true : false;
            // Dots are stripped and "Item" is prefixed, e.g. "14.01" becomes "Item1401". The
            // result must be a member of tsItemListaServico, or an exception is thrown.
            string item = string.Format("Item{0}", nfse.Cod_Servico.Replace(".", ""));
            if (!Enum.IsDefined(typeof(tsItemListaServico), item)) throw new Exception("Lista de serviço inválida!");

            dadosServico.ItemListaServico = (tsItemListaServico)Enum.Parse(typeof(tsItemListaServico), item);

            int CNAE = 0;
            // The CNAE is sent only when it parses as an integer above zero.
            if (int.TryParse(nfse.Emi_CNAE, out CNAE))
            {
                if (CNAE > 0)
                {
                    dadosServico.CodigoCnae = CNAE;
                    dadosServico.CodigoCnaeSpecified = true;
                }
            }
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                dadosServico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }
            dadosServico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // An empty value throws, while a non-numeric one falls back to 1 for ExigibilidadeISS.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao)) throw new NFSeCustomException("Código da Natureza de Operação não informada.");
            int Exigibilidade = 1;
            Exigibilidade = int.TryParse(nfse.Emi_NaturezaOperacao, out Exigibilidade) ? Exigibilidade : 1;
            dadosServico.ExigibilidadeISS = Convert.ToSByte(Exigibilidade);

            #endregion Servico

            return dadosServico;
        }

        private tcIdentificacaoPessoaEmpresa Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            #region Prestador
            tcIdentificacaoPessoaEmpresa PessoaEmpresa = infDps.Prestador = new tcIdentificacaoPessoaEmpresa();

            tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();
            tcCpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            // The provider is always tagged as Cnpj, whatever the length of the value.
            tcCpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            PessoaEmpresa.CpfCnpj = tcCpfCnpj;
            PessoaEmpresa.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            #endregion Prestador

            return PessoaEmpresa;
        }

        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            #region Destinatario
            tcDadosTomador tomador = infDps.TomadorServico = new tcDadosTomador();

            // Without a CPF/CNPJ the identification block is left out entirely; otherwise more
            // than 11 characters gives Cnpj.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoPessoaEmpresa()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco endereco = new tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;
            // A missing street number is sent as "1".
            endereco.Numero = string.IsNullOrEmpty(nfse.Cli_Numero) ? "1" : nfse.Cli_Numero;
            if (!string.IsNullOrEmpty(nfse.Cli_Complemento)) endereco.Complemento = nfse.Cli_Complemento;
            endereco.Bairro = nfse.Cli_Bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            // Cli_Estado must match a tsUf member, or Enum.Parse throws.
            endereco.Uf = (tsUf)Enum.Parse(typeof(tsUf), nfse.Cli_Estado);
            endereco.Cep = nfse.Cli_CEP;

            tomador.Item = endereco;

            List<string> contatos = new List<string>();
            List<ItemsChoiceType> itemsChoiceTypes = new List<ItemsChoiceType>();

            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
            {
                // Only parentheses, dashes and underscores are removed, e.g. "(51) 3333-4444"
                // becomes "51 33334444" with the space kept.
                contatos.Add(nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty));
                itemsChoiceTypes.Add(ItemsChoiceType.Telefone);
            }
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // For a semicolon-separated list, only the first address is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] Emails = nfse.Cli_email.Split(';');

                    contatos.Add(Emails[0]);
                    itemsChoiceTypes.Add(ItemsChoiceType.Email);
                }
                else
                {
                    contatos.Add(nfse.Cli_email);
                    itemsChoiceTypes.Add(ItemsChoiceType.Email);
                }
            }

            // The two arrays are filled in step, so each value at index i takes its element name
            // from the same index. When neither phone nor email is given, both arrays are empty.
            tomador.Contato = new tcContato()
            {
                Items = contatos.ToArray(),
                ItemsElementName = itemsChoiceTypes.ToArray()
            };

            #endregion Destinatario
            return tomador;
        }
    }
}
