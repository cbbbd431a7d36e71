/*
 * Turns one CAD_NFSe into a single-RPS batch and writes it to an XML file in the batch folder. It
 * strips the default schema namespace declarations, escapes special characters in the nodes and
 * sends the file through Transmissao. GeraLote builds the object in a fixed order: validation,
 * login, header, the Reg20 item with its Reg30 tax list, then Reg90 totals that read that list
 * back. The reply is parsed into nfse's Situacao, SituacaoInfo and protocol. A follow-up query may
 * then run to fetch what the reply lacked.
 */
using Jalritor.NFS_e.Conam_2_0.Serializacao;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Conam_2_0
{
    class TransmitirNFSe : Transmitir
    {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        {
        }

        /// <summary>
        /// Returns nothing; every outcome is written onto nfse. The file name depends only on note
        /// number and company, and FileMode.Create truncates, so resending the same note overwrites
        /// the previous file.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Sdt_processarpsin retorno = GeraLote(nfse);

            //Gera Xml
            string nomeArqEnvioResnuvem = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arqXmlEnvio1 = path_Arquivos.NFSe_Lote + "\\" + nomeArqEnvioResnuvem;

            XmlSerializer serializer = new XmlSerializer(typeof(Sdt_processarpsin));
            Stream stream = new FileStream(arqXmlEnvio1, FileMode.Create);
            StreamWriter writer = new StreamWriter(stream, System.Text.Encoding.UTF8);

            // Writes straight to the file stream. With no namespaces passed, XmlSerializer adds
            // the xsi and xsd declarations that are removed below. Closing the stream flushes it
            // and releases the file so it can be reloaded.
            serializer.Serialize(stream, retorno);
            stream.Close();


            // Transmission happens only when the file exists; otherwise the method ends without
            // changing nfse.
            if (System.IO.File.Exists(arqXmlEnvio1))
            {
                XmlDocument xml = new XmlDocument();
                xml.PreserveWhitespace = false;
                xml.Load(arqXmlEnvio1);

                // A plain text replace on InnerXml, and assigning InnerXml re-parses the whole
                // document each time.
                xml.InnerXml = xml.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                xml.InnerXml = xml.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                // Index 1 relies on the XML declaration written by the serializer being node 0,
                // which makes node 1 the root element.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xml.ChildNodes[1].ChildNodes); //Faz trocas das & < >

                // Saved again so the file on disk matches the document actually sent.
                xml.Save(arqXmlEnvio1);


                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);

                string xmlRetorno = transmissao.EnviarLoteRpsEnvio(xml);

                ProcessaRetorno(xmlRetorno, nfse, certificado);
                // A lookup runs only when the reply was not an Inconformidade and no verification
                // code is set yet. For example, a TRUE reply with no code triggers a lot-status
                // query.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                    new ConsultaNFSe().Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
            }
        }

        /// <summary>
        /// A Retorno element whose text is "TRUE" in any letter case counts as success. Otherwise,
        /// any Message elements mark the note as Inconformidade and list the errors. If neither is
        /// present, nfse is left as it was.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRetornoTransmissao = new XmlDocument();
            xmlRetornoTransmissao.LoadXml(xmlRetorno);

            XmlNodeList listaRetorno = xmlRetornoTransmissao.GetElementsByTagName("Retorno");
            // Requires at least one Retorno element in the reply; only the first one is read.
            string xmlRetornoInnerXml = listaRetorno[0].InnerXml;

            if (xmlRetornoInnerXml.ToUpper().Equals("TRUE"))
            {
                //Sucesso
                if (xmlRetornoTransmissao.GetElementsByTagName("Protocolo").Count > 0)
                    nfse.NumeroProtocolo = xmlRetornoTransmissao.GetElementsByTagName("Protocolo")[0].InnerText;
                // Stamped with the local machine clock, not a time taken from the reply.
                nfse.DataRecebimento = DateTime.Now;
                nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            }
            else if (xmlRetornoTransmissao.GetElementsByTagName("Message").Count > 0)
            {
                //Erros

                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string strErroId = string.Empty;
                string strErroDescricao = string.Empty;

                // i holds the Message count and j walks it. Id and Description are fetched by the
                // same position j, pairing them in document order. Two messages give "Erro:A |
                // Mensagem:B", a newline, then "Erro:C | Mensagem:D".
                for (int i = xmlRetornoTransmissao.GetElementsByTagName("Message").Count, j = 0; j < i; j++)
                {
                    strErroId = xmlRetornoTransmissao.GetElementsByTagName("Id")[j].InnerText;
                    strErroDescricao = xmlRetornoTransmissao.GetElementsByTagName("Description")[j].InnerText;

                    if (j > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1}", strErroId, strErroDescricao);

                    // This message text overrides the error: SituacaoInfo is replaced, the status
                    // becomes success and a lookup by RPS runs. The loop keeps going, so later
                    // messages are appended after the success text.
                    if (strErroDescricao.Contains("RPS fora de Sequencia"))
                    {
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        new ConsultaNFSe().Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }
                }
            }
        }

        /// <summary>
        /// The order matters: Reg90 reads the Reg30 array that GeraListaRps_reg20 creates, so the
        /// footer must come last.
        /// </summary>
        private Sdt_processarpsin GeraLote(CAD_NFSe nfse)
        {

            ValidaNota(nfse);

            //Instancia Sdt_processarpsn
            Sdt_processarpsin processarpsin = new Sdt_processarpsin();

            //Gera Login
            GeraLogin(processarpsin, nfse);

            //Gera SDTRPS
            Sdt_processarpsinSDTRPS loteRps = GeraLote(processarpsin, nfse);

            //Gera Lista Reg20
            GeraListaRps_reg20(loteRps, nfse);

            //Gera reg90
            GeraRodape_reg90(loteRps, nfse);

            return processarpsin;
        }

        /// <summary>
        /// Throws NFSeCustomException before any object is built. Tokens are required only when the
        /// service flags ask for them. Cod_Servico just needs to contain a dot: "01.07" passes,
        /// "0107" fails.
        /// </summary>
        private void ValidaNota(CAD_NFSe nfse)
        {
            if (_servicoNfse.SolicitarTokenEmpresa && string.IsNullOrEmpty(nfse.TokenNFSeEmpresa))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o Token da empresa no cadastro da empresa emissora da NFSe.</br>O token pode ser encontrado no portal da prefeitura, na opção de edição do seu perfil, logo abaixo do campo CPF.");
            if (_servicoNfse.SolicitarTokenUsuario && string.IsNullOrEmpty(nfse.TokenNFSeUsuario))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o Token do usuário no cadastro da empresa emissora da NFSe.</br>O token pode ser encontrado no portal da prefeitura, na opção de consulta do contribuinte, logo abaixo do campo Nome Fantasia.");
            if (!nfse.Cod_Servico.Contains("."))
                throw new NFSeCustomException("Lista de Serv.LC 116/03 no formato inválido. Exemplo: 00.00");
        }


        private void GeraLogin(Sdt_processarpsin processaRPS, CAD_NFSe nfse)
        {
            Sdt_processarpsinLogin login = processaRPS.Login = new Sdt_processarpsinLogin();
            login.CodigoUsuario = nfse.TokenNFSeUsuario;
            login.CodigoContribuinte = nfse.TokenNFSeEmpresa;
        }

        /// <summary>
        /// Overload that creates and attaches the SDTRPS header to processarpsin and returns it so
        /// the Reg20 and Reg90 steps can fill it.
        /// </summary>
        private Sdt_processarpsinSDTRPS GeraLote(Sdt_processarpsin processarpsin, CAD_NFSe nfse)
        {
            Sdt_processarpsinSDTRPS sdtRPS = processarpsin.SDTRPS = new Sdt_processarpsinSDTRPS();
            sdtRPS.Ano = nfse.DataEmissao.Year;
            sdtRPS.Mes = nfse.DataEmissao.Month.ToString();
            sdtRPS.CPFCNPJ = nfse.Emi_CPF_CNPJ.PadLeft(14, '0');
            sdtRPS.DTIni = Evvavex.Util.FormatHelper.Data(nfse.DataEmissao, Evvavex.Util.FormatHelper.FormatData.yyyy_MM_dd);
            sdtRPS.DTFin = Evvavex.Util.FormatHelper.Data(nfse.DataEmissao, Evvavex.Util.FormatHelper.FormatData.yyyy_MM_dd);
            sdtRPS.TipoTrib = nfse.Emi_NaturezaOperacao;
            sdtRPS.DtAdeSN = "";
            // The value comes from Emi_NaturezaOperacao. AliquotaISS uses plain ToString() here,
            // unlike the "#####0.00" format elsewhere, so its digits and separator follow the
            // current culture.
            if (sdtRPS.TipoTrib.Equals("4") || sdtRPS.TipoTrib.Equals("6"))//SN - Simples Nacional Campo obrigatório para TipoTrib igual a 4 => SN
                sdtRPS.AlqIssSN_IP = nfse.AliquotaISS.ToString();
            else
                sdtRPS.AlqIssSN_IP = "";
            sdtRPS.Versao = "2.00";
            return sdtRPS;
        }

        /// <summary>
        /// Builds exactly one Reg20Item per batch, which is why the footer sets QtdRegNormal to 1.
        /// </summary>
        private void GeraListaRps_reg20(Sdt_processarpsinSDTRPS loteRps, CAD_NFSe nfse)
        {
            Sdt_processarpsinSDTRPSReg20 reg20 = loteRps.Reg20 = new Sdt_processarpsinSDTRPSReg20();


            #region INFORMAÇÕES DO RPS
            Sdt_processarpsinSDTRPSReg20Reg20Item reg20Item = reg20.Reg20Item = new Sdt_processarpsinSDTRPSReg20Reg20Item();
            reg20Item.TipoNFS = "RPS";
            reg20Item.NumRps = nfse.NumeroRPS;
            reg20Item.SerRps = nfse.SerieRPS;
            reg20Item.DtEmi = Evvavex.Util.FormatHelper.Data(nfse.DataEmissao, Evvavex.Util.FormatHelper.FormatData.yyyy_MM_dd);

            // Any positive retention sets RetFonte to SIM; further down the same test sets VlIss
            // to zero, so retained ISS is not also reported as due.
            if (nfse.ISSQN_Retido > 0)
                reg20Item.RetFonte = "SIM";
            else
                reg20Item.RetFonte = "NAO";

            reg20Item.CodSrv = nfse.Cod_Servico;
            reg20Item.DiscrSrv = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);
            // "#####0.00" always gives at least one integer digit and two decimals, e.g. 1234.5
            // gives "1234.50" and 0.456 gives "0.46". VlNFS and VlBasCalc both come from
            // Base_Calculo.
            reg20Item.VlNFS = nfse.Base_Calculo.ToString("#####0.00");
            reg20Item.VlDed = nfse.Outras_Deducoes.ToString("#####0.00");

            // The check runs on the formatted text, so a deduction of 0.004 becomes "0.00" and
            // gets no DiscrDed.
            if (Evvavex.Util.ConversorHelper.Decimal(reg20Item.VlDed) > 0)
                reg20Item.DiscrDed = "VLR. Deduções";

            reg20Item.VlBasCalc = nfse.Base_Calculo.ToString("#####0.00");
            reg20Item.AlqIss = nfse.AliquotaISS.ToString("#####0.00");

            if (nfse.ISSQN_Retido > 0)
                reg20Item.VlIss = 0.ToString("#####0.00");
            else
                reg20Item.VlIss = nfse.ISSQN.ToString("#####0.00");

            reg20Item.VlIssRet = nfse.ISSQN_Retido.ToString("#####0.00");
            #endregion


            #region INF. CONTRIBUINTE(TOMADOR)
            //IMPORTANTE:Para os campos ENDEREÇO e RAZÃO SOCIAL deverão ser utilizadas a mesma informação já cadastrada no CCM, 
            //caso não estejam de acordo, o XML com o movimento será REJEITADO. Caso o CPF ou CNPJ não exista no CCM informar o endereço do serviço prestado.
            reg20Item.CpfCnpTom = nfse.Cli_CPF_CNPJ;
            reg20Item.RazSocTom = nfse.Cli_RazaoSocial;
            // The street type is fixed to RUA whatever the tomador's actual address is.
            reg20Item.TipoLogtom = "RUA";
            reg20Item.LogTom = nfse.Cli_Logradouro;
            reg20Item.NumEndTom = nfse.Cli_Numero;
            reg20Item.ComplEndTom = nfse.Cli_Complemento;
            reg20Item.BairroTom = nfse.Cli_Bairro;
            reg20Item.MunTom = nfse.Cli_Municipio;
            reg20Item.SiglaUFTom = nfse.Cli_Estado;
            reg20Item.CepTom = nfse.Cli_CEP;
            reg20Item.Telefone = nfse.Cli_Telefone;
            reg20Item.InscricaoMunicipal = nfse.Cli_Inscricao_Municipal;
            #endregion

            #region INF. LOCAL DO SERVIÇO
            //O campo IdentifISSQN (Indicador do LOCAL DE INCIDÊNCIA do ISSQN)
            //deverá ser com conteúdo igual a ‘D’, quando for informação do Domicílio do Prestador,
            //ou igual a ‘S’, quando for informação da Sede do prestador;


            //IMPORTANTE:As informações dos campos TIPO-LOGRADOURO a CEP deverão ser 
            //a mesma já cadastrada no CCM, caso o código de logradouro não esteja de acordo,
            //o XML com o movimento será REJEITADO ou informar o endereço do serviço prestado quando não for a Sede,
            //ou igual a ‘S’, quando for informação da Sede do prestador;
            if (nfse.IncidenciaISSQN.ToUpper().Equals("D"))
            {
                // Reached when IncidenciaISSQN is "D" in any letter case: the service location
                // takes the issuer's address.
                reg20Item.TipoLogLocPre = "RUA";
                reg20Item.LogLocPre = nfse.Emi_Logradouro;
                reg20Item.NumEndLocPre = nfse.Emi_Numero;
                reg20Item.ComplEndLocPre = nfse.Emi_Complemento;
                reg20Item.BairroLocPre = nfse.Emi_Bairro;
                reg20Item.MunLocPre = nfse.Emi_Municipio;
                reg20Item.SiglaUFLocpre = nfse.Emi_Estado;
                reg20Item.CepLocPre = nfse.Emi_CEP;
            }
            else
            {
                // Any other IncidenciaISSQN value, "S" included, takes the tomador's address as
                // the service location.
                reg20Item.TipoLogLocPre = "RUA";
                reg20Item.LogLocPre = nfse.Cli_Logradouro;
                reg20Item.NumEndLocPre = nfse.Cli_Numero;
                reg20Item.ComplEndLocPre = nfse.Cli_Complemento;
                reg20Item.BairroLocPre = nfse.Cli_Bairro;
                reg20Item.MunLocPre = nfse.Cli_Municipio;
                reg20Item.SiglaUFLocpre = nfse.Cli_Estado;
                reg20Item.CepLocPre = nfse.Cli_CEP;
            }

            // Only the first address of a semicolon list is sent: "a@x;b@y" gives "a@x". A null or
            // empty e-mail leaves Email1 unset.
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                if (nfse.Cli_email.Contains(";"))
                    reg20Item.Email1 = nfse.Cli_email.Split(';')[0];
                else
                    reg20Item.Email1 = nfse.Cli_email;
            }

            #endregion

            Gera_reg30(reg20Item, nfse);

        }




        /// <summary>
        /// Works in two passes with the same five conditions: it counts the positive taxes, sizes
        /// the array, then fills it in the fixed order COFINS, CSLL, INSS, IR, PIS. With only CSLL
        /// and PIS positive, the array has length 2 and holds [CSLL, PIS]. With none positive, it
        /// is empty.
        /// </summary>
        private void Gera_reg30(Sdt_processarpsinSDTRPSReg20Reg20Item reg20, CAD_NFSe nfse)
        {
            int cont = 0;
            if (nfse.Cofins > 0)
                cont += 1;

            if (nfse.CSLL > 0)
                cont += 1;

            if (nfse.INSS > 0)
                cont += 1;

            if (nfse.IRRF > 0)
                cont += 1;

            if (nfse.PIS > 0)
                cont += 1;


            // Both passes must test the same conditions, since i indexes into an array sized by
            // cont.
            reg20.Reg30 = new Serializacao.Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item[cont];
            int i = 0;
            if (nfse.Cofins > 0)
            {
                //Logo
                Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item Logo = new Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item();
                Logo.TributoSigla = "COFINS";
                Logo.TributoAliquota = nfse.AliquotaCofins.ToString("#####0.00");
                Logo.TributoValor = nfse.Cofins.ToString("#####0.00");

                reg20.Reg30[i] = Logo;
                i += 1;
            }

            if (nfse.CSLL > 0)
            {
                //Logo
                Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item Logo = new Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item();
                Logo.TributoSigla = "CSLL";
                Logo.TributoAliquota = nfse.AliquotaCSLL.ToString("#####0.00");
                Logo.TributoValor = nfse.CSLL.ToString("#####0.00");
                reg20.Reg30[i] = Logo;
                i += 1;
            }

            if (nfse.INSS > 0)
            {
                //Logo
                Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item Logo = new Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item();
                Logo.TributoSigla = "INSS";
                Logo.TributoAliquota = nfse.AliquotaINSS.ToString("#####0.00");
                Logo.TributoValor = nfse.INSS.ToString("#####0.00");
                reg20.Reg30[i] = Logo;
                i += 1;
            }

            if (nfse.IRRF > 0)
            {
                //Logo
                Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item Logo = new Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item();
                // IRRF is sent under the sigla IR.
                Logo.TributoSigla = "IR";
                Logo.TributoAliquota = nfse.AliquotaIRRF.ToString("#####0.00");
                Logo.TributoValor = nfse.IRRF.ToString("#####0.00");
                reg20.Reg30[i] = Logo;
                i += 1;
            }

            if (nfse.PIS > 0)
            {
                //Logo
                Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item Logo = new Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item();
                Logo.TributoSigla = "PIS";
                Logo.TributoAliquota = nfse.AliquotaPIS.ToString("#####0.00");
                Logo.TributoValor = nfse.PIS.ToString("#####0.00");
                reg20.Reg30[i] = Logo;
                i += 1;
            }
        }

        /// <summary>
        /// Totals for the single item. ValorISS follows the same retention rule as VlIss, and
        /// QtdReg30 is the length of the array built by Gera_reg30.
        /// </summary>
        private void GeraRodape_reg90(Sdt_processarpsinSDTRPS loteRps, CAD_NFSe nfse)
        {
            Sdt_processarpsinSDTRPSReg90 reg90 = loteRps.Reg90 = new Sdt_processarpsinSDTRPSReg90();

            reg90.QtdRegNormal = 1;
            reg90.ValorNFS = nfse.Base_Calculo.ToString("#####0.00");
            if (nfse.ISSQN_Retido > 0)
                reg90.ValorISS = 0.ToString("#####0.00");
            else
                reg90.ValorISS = nfse.ISSQN.ToString("#####0.00");

            reg90.ValorDed = nfse.Outras_Deducoes.ToString("#####0.00");
            reg90.ValorIssRetTom = nfse.ISSQN_Retido.ToString("#####0.00");
            reg90.QtdReg30 = loteRps.Reg20.Reg20Item.Reg30.Count();

            decimal valor = 0;
            // Sums the already formatted TributoValor strings, so the total adds the two-decimal
            // figures. Taxes of 1.234 and 2.344 are written as 1.23 and 2.34 and total 3.57, not
            // the 3.58 the raw sum would give.
            foreach (Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item item in loteRps.Reg20.Reg20Item.Reg30)
            {
                valor += Evvavex.Util.ConversorHelper.Decimal(item.TributoValor);
            }

            reg90.ValorTributos = valor.ToString("#####0.00");
        }
    }
}
