/*
 * Turns a CAD_NFSe record into a GerarNfseEnvio request, writes it to a lote file, signs it,
 * validates it against the bundled schemas, sends it and writes the reply back onto the same
 * record. Transmitir_NFSe sets the order: GeraLote builds the request, the file is reloaded and
 * cleaned, then signed, saved, validated, transmitted and parsed by ProcessaRetorno. The nfse
 * object is shared state that every step reads or changes (NumeroRPS, NumeroProtocolo, Situacao,
 * SituacaoInfo). A ConsultaNFSe lookup may follow, either from inside ProcessaRetorno or after it
 * returns.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Megasoft_2_02.Schemas;
using Jalritor.NFS_e.Megasoft_2_02.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using static Jalritor.NFS_e.UtilNfse.XMLHelper;

namespace Jalritor.NFS_e.Megasoft_2_02
{
    /// <summary>
    /// Megasoft version of Transmitir; _servicoNfse comes from the base class and is handed to
    /// Transmissao.
    /// </summary>
    class TransmitirNFSe : Transmitir
    {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {
        }

        /// <summary>
        /// Each step uses the file or document left by the step before. If the lote file is missing
        /// after serialization, nothing is signed or sent.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region Gera Lote

            GerarNfseEnvio gerarNfseEnvio = GeraLote(nfse);
            // For NumeroNota 15 and CodEmpresas 2 the name is "nfse_lote_15_2.xml".
            string nomeLote = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminhoLote = path_Arquivos.NFSe_Lote + "\\" + nomeLote;
            XmlSerializer xmlSerializer = new XmlSerializer(typeof(GerarNfseEnvio));
            // FileMode.Create overwrites an earlier lote for the same note and company.
            Stream stream = new FileStream(caminhoLote, FileMode.Create);
            StreamWriter swStream = new StreamWriter(stream, Encoding.UTF8);
            xmlSerializer.Serialize(stream, gerarNfseEnvio);

            // Closing flushes the stream, so the Load below reads the whole serialized document.
            stream.Close();

            #endregion Gera Lote

            #region Assina Lote

            if (File.Exists(caminhoLote))
            {
                XmlDocument docNfse = new XmlDocument();
                docNfse.PreserveWhitespace = false;
                docNfse.Load(caminhoLote);

                // Each InnerXml assignment reparses the document. These removals take out the
                // literal declaration and the xsd/xsi namespace declarations that XmlSerializer
                // adds.
                docNfse.InnerXml = docNfse.InnerXml.Replace("<?xml version=\"1.0\"?>", String.Empty);
                docNfse.InnerXml = docNfse.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", String.Empty);
                docNfse.InnerXml =
                    docNfse.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", String.Empty);
                // With the declaration gone, ChildNodes[0] is the root element, so the replacement
                // runs over the root's children.
                TextoHelper.SubstituiCaracteresHTML(docNfse.ChildNodes[0].ChildNodes);

                // Only elements with this tag name are signed.
                List<string> listTag = new List<string>();
                listTag.Add("InfDeclaracaoPrestacaoServico");

                var assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                docNfse = assinar.Assinar(docNfse, listTag, "");
                // The signed document is saved over the same path, so the file on disk matches
                // what is sent.
                docNfse.Save(caminhoLote);

                #endregion Assina Lote

                #region Valida Lote

                // Validation runs on the signed document, so the signature elements are checked
                // against the xmldsig schema as well.
                ValidarXML(docNfse); //Valida o XML.

                #endregion Valida Lote

                #region Transmiti Lote

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                String retorno = transmissao.EnviarLoteRpsEnvio(docNfse);
                // ProcessaRetorno may already have run a lookup; this second one runs only if the
                // reply raised no inconformity and no verification code was filled in.
                ProcessaRetorno(retorno, nfse, certificado);
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                #endregion
            }
        }

        /// <summary>
        /// Situacao starts as Processado_Com_Sucesso and turns into Inconformidade as soon as any
        /// Codigo element exists. The E92 and E10/E010 checks read only the last code in the loop.
        /// For example, codes E5 then E92 end as Aguardando, and the E5 text is replaced.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument ret = new XmlDocument();
            ret.LoadXml(xmlRetorno);

            if (ret.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = ret.GetElementsByTagName("Protocolo")[0].InnerText;

            if (ret.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(ret.GetElementsByTagName("DataRecebimento")[0].InnerText);

            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            if (ret.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string erro = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;
                // Mensagem is read at the same index as Codigo, so every code needs a matching
                // Mensagem element.
                for (int i = 0, j = ret.GetElementsByTagName("Codigo").Count; i < j; i++)
                {
                    erro = ret.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = ret.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    // Correcao can occur fewer times than Codigo; missing entries stay empty.
                    if (ret.GetElementsByTagName("Correcao").Count > i)
                        correcao = ret.GetElementsByTagName("Correcao")[i].InnerText;
                    // Entries are appended to whatever SituacaoInfo already held. A newline
                    // separates them only from the second one on.
                    if (i > 0) 
                        nfse.SituacaoInfo += Environment.NewLine; 
                    nfse.SituacaoInfo += $"Erro:{erro} | Mensagem:{mensagem} | Correção:{correcao}";

                }
                if (erro.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                // A reply with E10 or E010 is treated as success, and the note is looked up right
                // away.
                if (erro.Equals("E10") || erro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
            // A reply that carries InfNfse triggers a lookup, even if an error case above already
            // ran one.
            if (ret.GetElementsByTagName("InfNfse").Count > 0)
            {
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }

        /// <summary>
        /// Valida o XML.
        /// </summary>
        /// <param name="docXML"></param>
        private void ValidarXML(XmlDocument docXML)
        {
            // Two schemas are registered: the NFS-e namespace and the XML digital signature schema
            // with an empty namespace key.
            List<SchemaXSD> listaSchema = new List<SchemaXSD>();
            listaSchema.Add(new SchemaXSD()
            {
                NameSpace = "http://megasoftarrecadanet.com.br/xsd/nfse_v01.xsd",
                Xsd = Rec_XSD.nfse_v01
            });
            listaSchema.Add(new SchemaXSD()
            {
                NameSpace = "",
                Xsd = Rec_XSD.xmldsig_core_schema20020212
            });
            Jalritor.NFS_e.UtilNfse.XMLHelper.ValidarXML(docXML, listaSchema);
        }


        /// <summary>
        /// Gerar_RPS has to run first because it creates the tcInfDeclaracaoPrestacaoServico that
        /// the other builders fill in. Their return values are ignored, since each one assigns its
        /// part straight onto infDps.
        /// </summary>
        private GerarNfseEnvio GeraLote(CAD_NFSe nfse)
        {
            #region GerarNfseEnvio

            GerarNfseEnvio gerarNfseEnvio = new GerarNfseEnvio();
            var infDps = Gerar_RPS(gerarNfseEnvio, nfse);

            #region Servico

            Gerar_Servico(infDps, nfse);

            #endregion

            #region Prestador

            Gerar_Prestador(infDps, nfse);

            #endregion

            #region Tomador

            Gerar_Tomador(infDps, nfse);

            #endregion

            #endregion

            return gerarNfseEnvio;
        }

        private tcInfDeclaracaoPrestacaoServico Gerar_RPS(GerarNfseEnvio gerarNfseEnvio, CAD_NFSe nfse)
        {
            int numeroRPS = ConversorHelper.Int(nfse.NumeroRPS);
            var rps =
                gerarNfseEnvio.Rps = new tcDeclaracaoPrestacaoServico();
            var infDps = rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            var infRps = infDps.Rps = new tcInfRps();
            string serieRPS = nfse.SerieRPS;
            int tipoRPS = 1;
            tipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out tipoRPS) ? tipoRPS : 1;

            infRps.IdentificacaoRps = new tcIdentificacaoRps
            {
                Numero = numeroRPS.ToString(),
            };

            // NumeroRPS is overwritten with the converted integer's text, so the record keeps the
            // number that was sent.
            nfse.NumeroRPS = numeroRPS.ToString();

            // The issue date is the moment the request is built, not a value taken from the
            // record.
            infRps.DataEmissao = DateTime.Now;
            return infDps;
        }
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var documentoServico = infDps.Servico = new tcDadosServico();
            var valoresServico = documentoServico.Valores = new tcValoresDeclaracaoServico();
            // Formatting with "0.00" and parsing back rounds to two decimals, e.g. 10.456 gives
            // "10.46" and then 10.46. Both calls use the current culture, so the separators match.
            valoresServico.ValorServicos = decimal.Parse(string.Format("{0:0.00}",nfse.Valor_Total_Servicos));

            valoresServico.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            // XmlSerializer leaves out an element whose Specified flag is false, so zero
            // deductions and taxes are not sent.
            valoresServico.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;

            valoresServico.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            valoresServico.ValorPisSpecified = nfse.PIS > 0;

            valoresServico.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valoresServico.ValorCofinsSpecified = nfse.Cofins > 0;

            valoresServico.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            valoresServico.ValorInssSpecified = nfse.INSS > 0;

            valoresServico.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valoresServico.ValorIrSpecified = nfse.IRRF > 0;

            valoresServico.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valoresServico.ValorCsllSpecified = nfse.CSLL > 0;

            valoresServico.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            // The flag is tested on the rounded value, so 0.004 rounds to 0.00 and is omitted.
            valoresServico.OutrasRetencoesSpecified = valoresServico.OutrasRetencoes > 0;

            // Incidence "D" (any case, because of ToUpper) uses the issuer's IBGE municipality
            // code; any other value uses the incidence city.
            documentoServico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;

            // Any retained ISSQN greater than zero sends 1; zero or less sends 2.
            documentoServico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            valoresServico.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            // The rate is always sent except when incidence is "D".
            valoresServico.AliquotaSpecified = true;
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                valoresServico.AliquotaSpecified = false;
            }

            valoresServico.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional)); 
            valoresServico.DescontoIncondicionadoSpecified = valoresServico.DescontoIncondicionado > 0;

            // The conditional discount is fixed at zero, so its flag is false and the element is
            // never written.
            valoresServico.DescontoCondicionado = 0;
            valoresServico.DescontoCondicionadoSpecified = valoresServico.DescontoCondicionado > 0; ;

            // If the record has no municipal taxation code, the element stays unset.
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                documentoServico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            documentoServico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);
            return documentoServico;
        }

        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var documentoPrestador = infDps.Prestador = new tcIdentificacaoPrestador();

            // The provider's document is always tagged as Cnpj, whatever its length.
            tcCpfCnpj cpfCnpj = new tcCpfCnpj();
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            cpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            documentoPrestador.CpfCnpj = cpfCnpj;

            documentoPrestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            return documentoPrestador;
        }
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var documentoTomador = infDps.Tomador = new tcDadosTomador();
            // The taker's document is tagged Cnpj when it has more than 11 characters and Cpf
            // otherwise. A 14-digit value becomes Cnpj and an 11-digit one becomes Cpf.
            // Punctuation counts toward the length.
            documentoTomador.IdentificacaoTomador = new tcIdentificacaoTomador()
            {
                CpfCnpj = new tcCpfCnpj()
                {
                    ItemElementName =
                        nfse.Cli_CPF_CNPJ.Count() > 11
                            ? ItemChoiceType.Cnpj
                            : ItemChoiceType.Cpf,
                    Item = nfse.Cli_CPF_CNPJ
                }
            };

            documentoTomador.RazaoSocial = nfse.Cli_RazaoSocial;

            var endereco = documentoTomador.Endereco = new tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;

            // An empty street number is sent as "1", so the element always has a value.
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";


            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            // The municipality code is always written, even when it is zero.
            endereco.CodigoMunicipioSpecified = true;
            endereco.Cep = nfse.Cli_CEP;
            return documentoTomador;
        }
    }
}
