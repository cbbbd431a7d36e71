/*
 * Builds an NFS-e generation request from a CAD_NFSe record, writes it to an XML file, strips some
 * declarations and empty elements from the text, sends it through Transmissao, and reads the reply
 * back into the same record. Transmitir_NFSe drives the flow: GeraLote creates the request and its
 * declaration through Gerar_Lista_tcRps, then Gerar_Servico, Gerar_Prestador and Gerar_Tomador
 * fill their sections of that declaration. ProcessaRetorno sets protocol, receipt date, Situacao
 * and SituacaoInfo from the reply and in some cases calls ConsultaNFSe. The CAD_NFSe instance is
 * the shared state: it is read to build the request and written back at several steps, NumeroRPS
 * included.
 */
using System;
using Jalritor.NFS_e.NFSe_Services_Citta_2_03;
using Jalritor.NFS_e.UtilNfse;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Evvavex.Util;
using System.Xml;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.Xml;

namespace Jalritor.NFS_e.Citta_2_03
{
    internal class TransmitirNFSe : Transmitir
    {
        /// <summary>
        /// The service configuration is handed to the base class; it is later passed to Transmissao
        /// as _servicoNfse.
        /// </summary>
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse){ }

        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            gerarNfseEnvio loteRps = GeraLote(nfse);

            // The file name joins note number and company code, e.g. nota 15 and empresa 2 give
            // nfse_lote_15_2.xml; FileMode.Create overwrites any earlier file with that name.
            string nomeArquivoEnvLote = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string pastaenvio = path_Arquivos.NFSe_Lote + "\\" + nomeArquivoEnvLote;

            System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(gerarNfseEnvio));
            System.IO.Stream fs = new System.IO.FileStream(pastaenvio, System.IO.FileMode.Create);
            StreamWriter sw = new StreamWriter(fs, System.Text.Encoding.UTF8);
            serializer.Serialize(fs, loteRps);
            fs.Close();

            // Nothing is sent unless the serialized file is on disk.
            if (File.Exists(pastaenvio))
            {
                XmlDocument xDoc = new XmlDocument();
                xDoc.PreserveWhitespace = false;
                xDoc.Load(pastaenvio);

                // Each assignment to InnerXml reparses the edited text, so every replacement must
                // leave well-formed XML; the matches are exact strings, so any other spelling of
                // these items is left in place.
                xDoc.InnerXml = xDoc.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
               
                // The xsi:nil attributes are removed before the xmlns:xsi declaration; in the
                // other order the reparse would meet an undeclared xsi prefix and throw.
                xDoc.InnerXml = xDoc.InnerXml.Replace("xsi:nil=\"true\"", string.Empty);
                xDoc.InnerXml = xDoc.InnerXml.Replace("xmlns=\"http://localhost:8080/nfse/services/nfseSOAP?wsdl\"", string.Empty);
                xDoc.InnerXml = xDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                xDoc.InnerXml = xDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                // Only these empty elements, written in this exact self-closing form, are dropped
                // from the request.
                xDoc.InnerXml = xDoc.InnerXml.Replace("<RpsSubstituido />", string.Empty);
                xDoc.InnerXml = xDoc.InnerXml.Replace("<Cpf />", string.Empty);
                xDoc.InnerXml = xDoc.InnerXml.Replace("<Cnpj />", string.Empty);
                xDoc.InnerXml = xDoc.InnerXml.Replace("<Intermediario />", string.Empty);

                TextoHelper.SubstituiCaracteresHTML(xDoc.ChildNodes[0].ChildNodes);

                // The cleaned document is saved over the same file, so the file on disk matches
                // what is sent.
                xDoc.Save(pastaenvio);
                var transmissao = new Transmissao(_servicoNfse, certificado, nfse);
                string xmlRetorno = transmissao.EnviarLoteRpsEnvio(xDoc);
                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // When the reply was not an error and no verification code has been filled in, the
                // note is looked up by lot to try to fetch it.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade &&
                    string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }

        /// <summary>
        /// Reads the reply into nfse; only the first Protocolo and DataRecebimento are taken, and
        /// DataRecebimento goes through Convert.ToDateTime, which throws FormatException on text it
        /// cannot parse.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            var xmlRetornoDoc = new XmlDocument();
            xmlRetornoDoc.LoadXml(xmlRetorno);

            var lista = xmlRetornoDoc.GetElementsByTagName("Protocolo");
            if (lista.Count > 0)
                nfse.NumeroProtocolo = lista[0].InnerText;

            lista = xmlRetornoDoc.GetElementsByTagName("DataRecebimento");
            if (lista.Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(lista[0].InnerText);

            // Success is the default; it is replaced below only when the reply holds at least one
            // Codigo element.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            lista = xmlRetornoDoc.GetElementsByTagName("Codigo");
            if (lista.Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;
                int qtdeRetornos = lista.Count;
                // The i-th Codigo is paired with the i-th Mensagem and Correcao in document order.
                for (int loop = 0; loop < qtdeRetornos; loop++)
                {
                    codigo = lista[loop].InnerText;
                    mensagem = xmlRetornoDoc.GetElementsByTagName("Mensagem")[loop].InnerText;
                    correcao = string.Empty;
                    // Correcao is read only when the reply contains one at this position;
                    // otherwise the line carries an empty correction.
                    if (xmlRetornoDoc.GetElementsByTagName("Correcao").Count > loop)
                        correcao = xmlRetornoDoc.GetElementsByTagName("Correcao")[loop].InnerText;

                    // Lines are appended to whatever SituacaoInfo already held; from the second
                    // line on a newline separates them, e.g. two errors give "Erro:A | Mensagem:x
                    // | Correção:y", a newline, then the second line.
                    if (loop > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                // Only the last code read in the loop is tested here and below, so with several
                // errors only the final one decides these cases.
                if (codigo.Equals("E92"))
                {
                    // E92 replaces the whole error text with a waiting message.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // E10 or E010 is treated as success, and the note is then looked up by RPS.
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }

                // Only L02, as the last code, goes on to the InfNfse check; a reply with no Codigo
                // at all also reaches it.
                if (codigo != "L02")
                    return;
            }

            // When the reply already carries InfNfse, the note is looked up by RPS to fill in its
            // data.
            lista = xmlRetornoDoc.GetElementsByTagName("InfNfse");
            if (lista.Count > 0)
            {
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }

        /// <summary>
        /// Gerar_Lista_tcRps must run first, since it creates the declaration that the other three
        /// builders attach their sections to.
        /// </summary>
        private gerarNfseEnvio GeraLote(CAD_NFSe nfse)
        {
            gerarNfseEnvio loteRps = new gerarNfseEnvio();

            var infDps = Gerar_Lista_tcRps(loteRps, nfse);

            Gerar_Servico(infDps, nfse);
            Gerar_Prestador(infDps, nfse);
            Gerar_Tomador(infDps, nfse);

            return loteRps;
        }

        /// <summary>
        /// Fills the RPS identity, dates and tax flags and returns the declaration for the other
        /// builders; both Ids join a letter with the RPS number, e.g. 42 gives R42 for the
        /// declaration and L42 for the RPS.
        /// </summary>
        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(gerarNfseEnvio loteRps,
            CAD_NFSe nfse)
        {
            int NumeroNFS = ConversorHelper.Int(nfse.NumeroRPS);

            var Lista_tcRps = loteRps.Rps = new tcDeclaracaoPrestacaoServico();

            tcInfDeclaracaoPrestacaoServico infDps = Lista_tcRps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();

            string tipoIdInfDps = "R";
            infDps.Id = string.Format("{0}{1}", tipoIdInfDps, NumeroNFS.ToString());
             
            tcInfRps tcInfRps = infDps.Rps = new tcInfRps();

            tipoIdInfDps = "L";
            tcInfRps.Id = string.Format("{0}{1}", tipoIdInfDps, NumeroNFS.ToString());

            string serie = nfse.SerieRPS;

            int TipoRPS = 1;
            // A TipoRPS that does not parse as an integer falls back to 1; Convert.ToSByte throws
            // OverflowException outside -128 to 127.
            TipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out TipoRPS) ? TipoRPS : 1;

            tcInfRps.IdentificacaoRps = new tcIdentificacaoRps
            {
                Numero = NumeroNFS.ToString(),
                Serie = serie,
                Tipo = Convert.ToSByte(TipoRPS),
                TipoSpecified = true
            };
            // The number as sent is written back to the record.
            nfse.NumeroRPS = NumeroNFS.ToString();

            // Issue date is the current local time, and Competencia reuses that same value.
            tcInfRps.DataEmissao = DateTime.Now;
             
            infDps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // With the Specified flag left false, a regime of zero is not written to the XML.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDps.RegimeEspecialTributacaoSpecified = true;

            int OptanteSN = 2;
            // A non-numeric Simples Nacional option falls back to 2.
            OptanteSN = int.TryParse(nfse.Emi_OptanteSimplesNacional, out OptanteSN) ? OptanteSN : 2;
            infDps.OptanteSimplesNacional = Convert.ToSByte(OptanteSN);

            infDps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
             
            infDps.Competencia = tcInfRps.DataEmissao;

            tcInfRps.Status = 1;
             
            infDps.OutrasInformacoes = nfse.MensagemAdicional;

            return infDps;
        }

        /// <summary>
        /// Each amount is formatted to two decimals and parsed back, rounding it, e.g. 10.456
        /// becomes "10.46" and then 10.46; both steps use the current culture.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps,
            CAD_NFSe nfse)
        {
            var servico = infDps.Servico = new tcDadosServico();

            var valores = servico.Valores = new tcValoresDeclaracaoServico();
            valores.ValorServicos = double.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            valores.ValorServicosSpecified = true;
            valores.ValorDeducoes = double.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            valores.ValorDeducoesSpecified = true;
            valores.ValorPis = double.Parse(string.Format("{0:0.00}", nfse.PIS));
            valores.ValorPisSpecified = true;
            valores.ValorCofins = double.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valores.ValorCofinsSpecified = true;
            valores.ValorInss = double.Parse(string.Format("{0:0.00}", nfse.INSS));
            valores.ValorInssSpecified = true;
            valores.ValorIr = double.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valores.ValorIrSpecified = true;
            valores.ValorCsll = double.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valores.ValorCsllSpecified = true;
            valores.OutrasRetencoes = double.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            valores.OutrasRetencoesSpecified = true;

            // T gives 1 and any other value 2, but the element is written only when ISSQN_Retido
            // is above zero.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                servico.ResponsavelRetencao = Convert.ToSByte(1);
            }
            else
            {
                servico.ResponsavelRetencao = Convert.ToSByte(2);
            }
            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;

            // Incidence D uses the issuer's municipality for both fields; any other value uses the
            // incidence city code.
            if (nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
                servico.MunicipioIncidencia = nfse.Emi_Cod_MunicipioIBGE;
            }
            else
            {
                servico.CodigoMunicipio = nfse.CodCidadeIBGEIncidenciaISSQN;
                servico.MunicipioIncidencia = nfse.CodCidadeIBGEIncidenciaISSQN;
                
            }

            servico.MunicipioIncidenciaSpecified = true;
            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);

            valores.ValorIss = double.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            valores.Aliquota = double.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            valores.ValorIssSpecified = true;
            valores.AliquotaSpecified = true;
            valores.DescontoIncondicionado = double.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            // Discounts are written only when positive; the conditional discount is fixed at zero,
            // so it is never written.
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0;
            valores.DescontoCondicionado = double.Parse(string.Format("{0:0.00}", 0));
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0;

            // The service item must contain a dot, e.g. "01.07" passes and "0107" throws.
            if (!nfse.Cod_Servico.Contains("."))
                throw new NFSeCustomException("Lista de Serv.LC 116/03 no formato inválido. Exemplo: 00.00");

            servico.ItemListaServico = nfse.Cod_Servico;
            int codigoCnae = 0;
            // CNAE is written only when it parses as an integer above zero.
            if (int.TryParse(nfse.Emi_CNAE, out codigoCnae))
            {
                if (codigoCnae > 0)
                {
                    servico.CodigoCnae = codigoCnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse,false);

            // An empty nature of operation stops the build; a non-numeric one still passes and
            // gives ExigibilidadeISS 1.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int ExigibilidadeISS = 1;
            ExigibilidadeISS = int.TryParse(nfse.Emi_NaturezaOperacao, out ExigibilidadeISS) ? ExigibilidadeISS : 1;
            servico.ExigibilidadeISS = Convert.ToSByte(ExigibilidadeISS);
                        

            return servico;
        }

        /// <summary>
        /// Builds the provider block; the document counts as CNPJ when longer than 11 characters,
        /// so 14 digits give CNPJ and 11 give CPF, and any punctuation counts toward the length.
        /// </summary>
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps,
            CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infDps.Prestador = new tcIdentificacaoPrestador();

            tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();

            if (nfse.Emi_CPF_CNPJ.Length > 11)
                tcCpfCnpj.Cnpj = nfse.Emi_CPF_CNPJ;
            else
                tcCpfCnpj.Cpf = nfse.Emi_CPF_CNPJ;

            prestador.CpfCnpj = tcCpfCnpj;

            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        /// <summary>
        /// Builds the customer block; CpfCnpj is set only when a document is given, using the same
        /// 11-character rule as the provider.
        /// </summary>
        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, 
            CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infDps.Tomador = new tcDadosTomador();

            tomador.IdentificacaoTomador = new tcIdentificacaoTomador();
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tcCpfCnpj tcCpfCnpj = new tcCpfCnpj();
                if (nfse.Cli_CPF_CNPJ.Length > 11)
                    tcCpfCnpj.Cnpj = nfse.Cli_CPF_CNPJ;
                else
                    tcCpfCnpj.Cpf = nfse.Cli_CPF_CNPJ;
                
                tomador.IdentificacaoTomador.CpfCnpj = tcCpfCnpj;
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            tcEndereco servico_enderecoTomador = tomador.Endereco = new tcEndereco();

            servico_enderecoTomador.Endereco = nfse.Cli_Logradouro;
            // A missing street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                servico_enderecoTomador.Numero = nfse.Cli_Numero;
            else
                servico_enderecoTomador.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                servico_enderecoTomador.Complemento = nfse.Cli_Complemento;
            servico_enderecoTomador.Bairro = nfse.Cli_Bairro;
            servico_enderecoTomador.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            servico_enderecoTomador.CodigoMunicipioSpecified = true;
            servico_enderecoTomador.Uf = nfse.Cli_Estado;
            servico_enderecoTomador.Cep = nfse.Cli_CEP;

            tcContato servico_constatoTomador = new tcContato();
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                servico_constatoTomador.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Only the first address of a semicolon list is sent, e.g. "a@x;b@y" gives "a@x".
                if (nfse.Cli_email.Contains(";"))
                {
                    var emails = nfse.Cli_email.Split(';');
                    servico_constatoTomador.Email = emails[0];
                }
                else
                {
                    servico_constatoTomador.Email = nfse.Cli_email;
                }
            }  
         
            // The contact block is attached even when neither phone nor email was set.
            tomador.Contato = servico_constatoTomador;

            return tomador;
        }
    }
}
