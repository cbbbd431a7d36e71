/*
 * Builds a service-invoice request from a CAD_NFSe record, writes it to a lot file, sends it
 * through Transmissao and folds the reply back into that same record. Transmitir_NFSe drives the
 * flow: GeraLote fills the declaration through the four Gerar_ builders, then the XML is
 * serialized, reloaded, cleaned of HTML characters and sent. ProcessaRetorno reads the protocol,
 * date and error list from the reply, and may start a ConsultaNFSe query. The CAD_NFSe instance is
 * the shared state: the builders read it and rewrite NumeroRPS, and reply handling sets the
 * Situacao, SituacaoInfo and protocol fields that the caller then checks.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.Util.API;
using Evvavex.Util;
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.DataSmart_2_01.Serializacao.servico_nfse;

namespace Jalritor.NFS_e.DataSmart_2_01
{
    /// <summary>
    /// Uses the _servicoNfse inherited from Transmitir when it creates the Transmissao;
    /// Transmitir_NFSe and the constructor are the only non-private members.
    /// </summary>
    class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {

        }

        /// <summary>
        /// The lot file is named from NumeroNota and CodEmpresas, so sending the same note for the
        /// same company again overwrites the earlier file.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            //Montar o XML
            var gerarNfseEnvio = GeraLote(nfse);
            //
            string nomeArquivo = String.Format("nfse_lote_{0}_{1}.xml",
                    nfse.NumeroNota, nfse.CodEmpresas);
            // Joins the folder and file name with a backslash, so NFSe_Lote is expected without a
            // trailing separator.
            string path = path_Arquivos.NFSe_Lote + @"\" + nomeArquivo;

            XmlSerializer ser = new XmlSerializer(typeof(GerarNfseEnvio));

            // FileMode.Create truncates any existing file of the same name.
            Stream SW = new FileStream(path, FileMode.Create);
            StreamWriter SR = new StreamWriter(SW, System.Text.Encoding.UTF8);

            ser.Serialize(SW, gerarNfseEnvio);
            // Closing flushes the serialized bytes and releases the file before it is reloaded
            // from the same path below.
            SW.Close();
            //
            if (File.Exists(path))
            {
                var xml = new XmlDocument();
                xml.PreserveWhitespace = false;
                xml.Load(path);

                // XmlSerializer writes an XML declaration first, so ChildNodes[1] is the root
                // element and its children are the ones cleaned.
                TextoHelper.SubstituiCaracteresHTML(xml.ChildNodes[1].ChildNodes);
                xml.Save(path);
                //Transmitir o XML
                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // The reply arrives as a raw string and is parsed only inside ProcessaRetorno.
                string xmlRetorno = transmissao.EnviarLoteRpsEnvio(xml);
                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // A lot query follows only when the reply raised no inconformity and no
                // verification code has been filled yet, for example when the reply held only a
                // Protocolo.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    ConsultaNFSe consultaNfse = new ConsultaNFSe();
                    consultaNfse.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                }
            }
        }

        /// <summary>
        /// Reads the reply by tag name anywhere in the document, so nesting and namespaces do not
        /// matter. It sets status, message and protocol fields on nfse, and may query the NFS-e by
        /// RPS.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlRetornoTratado = new XmlDocument();
            xmlRetornoTratado.LoadXml(xmlRetorno);

            if (xmlRetornoTratado.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlRetornoTratado.GetElementsByTagName("Protocolo")[0].InnerText;

            if (xmlRetornoTratado.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlRetornoTratado.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Success is the default and stays unless Codigo elements are found below.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (xmlRetornoTratado.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string erro = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                int qtd = xmlRetornoTratado.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < qtd; i++)
                {

                    // Each Codigo is paired by position with the Mensagem at the same index.
                    erro = xmlRetornoTratado.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlRetornoTratado.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    // The i-th Correcao is read only when one exists at that position; otherwise
                    // the correction is left empty.
                    if (xmlRetornoTratado.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlRetornoTratado.GetElementsByTagName("Correcao")[i].InnerText;

                    // Entries after the first start on a new line, so two errors give two lines of
                    // "Erro | Mensagem | Correção".
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erro, mensagem, correcao);

                    //Erro de NFSe já gerada
                    if (erro.Equals("E10") || erro.Equals("E010"))
                    {
                        // Replaces the text built so far. Codes read after this one are still
                        // appended to it, and a later iteration can't change Situacao back.
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        ConsultaNFSe consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }

                }
                //Erro de NFS-e inexistente
                if (erro.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
            }

            // A reply carrying InfNfse triggers a query by RPS even after the error handling
            // above.
            if (xmlRetornoTratado.GetElementsByTagName("InfNfse").Count > 0)
            {
                //Protocolo já foi processado em outro momento (foi consultado e pego a NFS-e)
                ConsultaNFSe consulta = new ConsultaNFSe();
                consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }

        }

        /// <summary>
        /// The order matters: Gerar_tcInfDec creates the declaration object that the three later
        /// builders attach their parts to.
        /// </summary>
        private GerarNfseEnvio GeraLote(CAD_NFSe nfse)
        {
            var gerarNfse = new GerarNfseEnvio();
            var infDec = Gerar_tcInfDec(gerarNfse, nfse);
            Gerar_Servico(infDec, nfse);
            Gerar_Prestador(infDec, nfse);
            Gerar_Tomador(infDec, nfse);

            return gerarNfse;
        }

        private tcInfDeclaracaoPrestacaoServico Gerar_tcInfDec(GerarNfseEnvio gerarNfseEnvios,
            CAD_NFSe nfse)
        {
            //--------
            //Id = Campo “Id” – formado por “Inscricao do prestador” + Numero do RPS sendo que o tamanho da “Inscrição do prestador” + “Número do RPS” não deve ultrapassar 100 (cem) caracteres;
            //Numero = Número do RPS (R1) – deverá vir com os campos “Id” e “Número do RPS” com o mesmo valor;
            //--------
            int numeroRps = ConversorHelper.Int(nfse.NumeroRPS);

            gerarNfseEnvios.Rps = new tcDeclaracaoPrestacaoServico();
            var infDec = gerarNfseEnvios.Rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            // With a numeric RPS of 42 the Id becomes "R42", and IdentificacaoRps.Numero gets the
            // same "42".
            infDec.Id = string.Format("R{0}", numeroRps.ToString());

            infDec.Rps = new tcInfRps();
            int tipoRps = 1;
            // Falls back to type 1 when TipoRPS does not parse as an integer.
            tipoRps = int.TryParse(nfse.TipoRPS.ToString(), out tipoRps) ? tipoRps : 1;
            infDec.Rps.IdentificacaoRps = new tcIdentificacaoRps()
            {
                Numero = numeroRps.ToString(),
                Serie = nfse.SerieRPS,
                Tipo = Convert.ToSByte(tipoRps)
            };
            // Writes the normalized number back, so a stored "0042" is kept as "42" if the
            // converter yields 42.
            nfse.NumeroRPS = numeroRps.ToString();
            // Emission date is the send time, and Competencia copies it below.
            infDec.Rps.DataEmissao = DateTime.Now;

            infDec.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // The regime element is serialized only for positive values. A zero is assigned but
            // omitted because its Specified flag stays false.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infDec.RegimeEspecialTributacaoSpecified = true;
           

            int optanteSimples = 2; // não optante do simples nacional
            // A blank or non-numeric value becomes 2.
            optanteSimples = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimples) ? optanteSimples : 2;

            infDec.OptanteSimplesNacional = Convert.ToSByte(optanteSimples);
            infDec.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);
            infDec.Competencia = infDec.Rps.DataEmissao;
            infDec.Rps.Status = 1; // Normal
            return infDec;
        }

        /// <summary>
        /// Amounts are rounded to two decimals by formatting and reparsing, e.g. 10.456 becomes
        /// "10.46" and then 10.46. Each optional amount is sent only when its Specified flag is
        /// set.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDec,
           CAD_NFSe nfse)
        {
            var servico = infDec.Servico = new tcDadosServico();

            var val = servico.Valores = new tcValoresDeclaracaoServico();
            val.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            val.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            // Most flags test the raw amount. OutrasRetencoes and DescontoIncondicionado test the
            // rounded value, so 0.004 rounds to 0.00 and is omitted.
            val.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;
            val.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            val.ValorPisSpecified = nfse.PIS > 0;
            val.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            val.ValorCofinsSpecified = nfse.Cofins > 0;
            val.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            val.ValorInssSpecified = nfse.INSS > 0;
            val.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            val.ValorIrSpecified = nfse.IRRF > 0;
            val.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            val.ValorCsllSpecified = nfse.CSLL > 0;
            val.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            val.OutrasRetencoesSpecified = val.OutrasRetencoes > 0;

            // "T" maps to 1 and any other value to 2. The element is emitted only when ISS was
            // withheld.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
                servico.ResponsavelRetencao = 1;
            else
                servico.ResponsavelRetencao = 2;

            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0;
            servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            servico.CodigoPais = "1058";
            // "D" selects the emitter's own municipality; any other value uses the incidence city
            // code from the record.
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;
            // IssRetido is 1 when any ISS was withheld and 2 otherwise, and this is always sent.
            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
            val.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            val.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            val.ValorIssSpecified = true;
            val.AliquotaSpecified = true;
            val.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            val.DescontoIncondicionadoSpecified = val.DescontoIncondicionado > 0;
            // The conditional discount is always zero, so its Specified flag is never set and the
            // element is never sent.
            val.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            val.DescontoCondicionadoSpecified = val.DescontoCondicionado > 0;
            servico.ItemListaServico = nfse.Cod_Servico;
            int cnae = 0;
            // CNAE is sent only when it parses as a positive integer.
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0)
                {
                    servico.CodigoCnae = cnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // Natureza de Operação feeds ExigibilidadeISS and is required. A non-numeric value
            // does not throw and becomes 1.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int naturezaOperacaoExigibilidadeISS = 1;
            naturezaOperacaoExigibilidadeISS = int.TryParse(nfse.Emi_NaturezaOperacao, out naturezaOperacaoExigibilidadeISS) ? naturezaOperacaoExigibilidadeISS : 1;

            servico.ExigibilidadeISS = Convert.ToSByte(naturezaOperacaoExigibilidadeISS);

            return servico;
        }

        /// <summary>
        /// When tipopAmbiente is 2, the CNPJ and municipal registration are replaced by fixed
        /// values. The identifier is always tagged as Cnpj, even when a CPF is stored.
        /// </summary>
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDec,
            CAD_NFSe nfse)
        {
            var prestador = infDec.Prestador = new tcIdentificacaoPrestador();
            string CpfCnpj = nfse.Emi_CPF_CNPJ;
            if (nfse.tipopAmbiente == 2) CpfCnpj = "04215111000176";
            var cpfCnpj = new tcCpfCnpj();
            cpfCnpj.Item = CpfCnpj;
            cpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            prestador.CpfCnpj = cpfCnpj;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            if (nfse.tipopAmbiente == 2) prestador.InscricaoMunicipal = "4/4040";
            return prestador;
        }

        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDec,
            CAD_NFSe nfse)
        {
            var tomador = infDec.Tomador = new tcDadosTomador();

            // With no client CPF/CNPJ the identification block is left out entirely. Otherwise
            // more than 11 characters selects Cnpj, e.g. 14 digits, and 11 or fewer selects Cpf.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador()
                {
                    CpfCnpj = new tcCpfCnpj()
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;
            var endereco = tomador.Endereco = new tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;
            // An empty street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero)) endereco.Numero = nfse.Cli_Numero;
            else endereco.Numero = "1";
            if (!string.IsNullOrEmpty(nfse.Cli_Complemento)) endereco.Complemento = nfse.Cli_Complemento;

            string bairro = nfse.Cli_Bairro;
            // The district is cut to 20 characters, so a 25-character name keeps its first 20.
            if (bairro.Length > 20)

                bairro = bairro.Substring(0, 20);

            endereco.Bairro = bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            // The municipality code is always emitted, even when the record leaves it at its
            // default.
            endereco.CodigoMunicipioSpecified = true;
            endereco.Uf = nfse.Cli_Estado;
            endereco.Cep = nfse.Cli_CEP;

            var contato = new tcContato();
            // Strips brackets, hyphens and underscores but not spaces, so "(11) 9999-0000" becomes
            // "11 99990000".
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty)
                    .Replace(")", string.Empty).Replace("-", string.Empty)
                    .Replace("_", string.Empty);
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // When several addresses are separated by semicolons, only the first is sent.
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
            tomador.Contato = contato;

            return tomador;

        }
    }
}
