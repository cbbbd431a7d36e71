/*
 * Turns one CAD_NFSe record into an ISSNet batch ("lote") holding exactly one RPS, then signs it,
 * validates it, sends it and records the outcome on the same record. GeraLote and its Gerar_
 * helpers build the object tree top-down, and each helper attaches its node to the parent passed
 * in. The tree is serialized to a file, reloaded, cleaned of HTML characters, signed on the
 * LoteRps element, saved again and checked against the embedded XSDs before Transmissao sends it.
 * ProcessaRetorno reads the reply into the record's protocol, reception date and status fields.
 * When no error was reported and no verification code is present, a follow-up status query runs.
 * The record is changed along the way: NumeroLote and NumeroRPS are written back during building.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Serialization;
using Formatacao = Evvavex.Util.FormatHelper;
using Jalritor.NFS_e.IssNet_1_0.Schemas;
using Evvavex.Util;

namespace Jalritor.NFS_e.IssNet_1_0
{
    internal class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse) { }

        /// <summary>
        /// The steps must run in this order: serialize, reload, clean, sign, save, validate, send,
        /// read the reply. Validation runs on the signed document, so the Signature element has to
        /// satisfy the xmldsig schema too. Because GeraLote runs first, its exceptions (such as a
        /// missing natureza) stop the process before any file is written.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.EnviarLoteRpsEnvio enviarLoteRpsEnvio = GeraLote(nfse);

            // Example: NumeroNota 123 and CodEmpresas 7 give "nfse_lote_123_7.xml".
            // FileMode.Create below overwrites a file left by an earlier attempt for the same
            // note.
            string arquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The path is joined with a literal backslash, which assumes Windows path separators.
            string arqXML = path_Arquivos.NFSe_Lote + @"\" + arquivo;

            System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.EnviarLoteRpsEnvio));
            System.IO.Stream writer = new System.IO.FileStream(arqXML, FileMode.Create);
            System.IO.StreamWriter swr = new System.IO.StreamWriter(writer, System.Text.Encoding.UTF8);
            // Serializes straight into the FileStream. XmlSerializer writes an XML declaration
            // first, so after reloading, the root element sits at ChildNodes[1].
            serializer.Serialize(writer, enviarLoteRpsEnvio);
            writer.Close();

            // If the file is missing, nothing is signed or sent and the record's status is left
            // unchanged.
            if (System.IO.File.Exists(arqXML))
            {
                var docXML = new XmlDocument();
                // Whitespace nodes from the serializer's indented output are dropped on load, so
                // they are not part of the signed content.
                docXML.PreserveWhitespace = false;
                docXML.Load(arqXML);

                // Index 1 skips the XML declaration at index 0, so the replacement works on the
                // children of the EnviarLoteRpsEnvio root.
                TextoHelper.SubstituiCaracteresHTML(docXML.ChildNodes[1].ChildNodes);

                // Names the element to sign. The "id" argument points at LoteRps's id attribute,
                // which Gerar_tcLoteRps sets to "L" plus the batch number.
                List<string> within = new List<string>() { "LoteRps" };

                AssinarNFSe assinarNFSe = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                docXML = assinarNFSe.Assinar(docXML, within, "id");

                // Overwrites the unsigned file, so what stays on disk is the signed version that
                // is about to be sent.
                docXML.Save(arqXML);

                ValidarXML(docXML);


                Transmissao transmissao = new Transmissao(this._servicoNfse, certificado);

                string result = transmissao.EnviarLoteRpsEnvio(docXML);

                ProcessaRetorno(result, nfse, certificado);

                //se tiver erro de tag sem correspondencia não precisa consultar
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    // Reached when ProcessaRetorno left the status at success or Aguardando and
                    // there is still no verification code. For E10 replies, ProcessaRetorno has
                    // already run an RPS query. This status query runs only if Codigo_Verificacao
                    // is still empty after that.
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Registers the service's own schema under its target namespace, plus three shared schemas
        /// from the embedded Rec_XSD resources, all keyed with an empty namespace.
        /// </summary>
        private void ValidarXML(XmlDocument docXML)
        {
            List<XMLHelper.SchemaXSD> Schemas = new List<XMLHelper.SchemaXSD>();
            Schemas.Add(new XMLHelper.SchemaXSD { NameSpace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/servico_enviar_lote_rps_envio.xsd", Xsd = Rec_XSD.servico_enviar_lote_rps_envio });
            Schemas.Add(new XMLHelper.SchemaXSD { NameSpace = "", Xsd = Rec_XSD.tipos_complexos });
            Schemas.Add(new XMLHelper.SchemaXSD { NameSpace = "", Xsd = Rec_XSD.tipos_simples });
            Schemas.Add(new XMLHelper.SchemaXSD { NameSpace = "", Xsd = Rec_XSD.xmldsig_core_schema20020212 });

            XMLHelper.ValidarXML(docXML, Schemas);
        }

        /// <summary>
        /// Sets success first, then downgrades the status if the reply holds any Codigo element.
        /// The last code read then picks one of two special outcomes.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // Cleans the reply before LoadXml, which throws XmlException on text that is not
            // well-formed XML.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // GetElementsByTagName matches on the element's qualified name anywhere in the reply,
            // and only the first match is used.
            if (xmlDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlDoc.GetElementsByTagName("Protocolo")[0].InnerText;

            if (xmlDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // This is the default outcome. It holds only if the reply contains no Codigo element
            // at all.
            nfse.SituacaoInfo = "4 – Processado com Sucesso;";
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string Codigo = string.Empty;
                string Mensagem = string.Empty;
                string Correcao = string.Empty;

                // Mensagem is read at the same index with no count check, so each Codigo needs a
                // matching Mensagem. Correcao is optional; with two Codigo and one Correcao, the
                // second line gets an empty correction.
                for (int i = 0; i < xmlDoc.GetElementsByTagName("Codigo").Count; i++)
                {
                    Codigo = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    Mensagem = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    Correcao = string.Empty;
                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i)
                        Correcao = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;


                    // A newline is added before each entry after the first, so lines separate
                    // without a trailing newline.
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", Codigo, Mensagem, Correcao);
                }

                // After the loop, Codigo holds only the last code. A reply with codes X then E92
                // becomes Aguardando, and the error text built above is replaced.
                if (Codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // Both spellings of this code reset the status to success and start a query by
                // RPS. When the last code is neither E92 nor E10/E010, the status stays
                // Inconformidade.
                if (Codigo.Equals("E10") || Codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }


            }
        }

        /// <summary>
        /// Each Gerar_ helper hangs its node on the parent it receives, so only the tree rooted in
        /// enviarLoteRpsEnvio matters, not the returned locals. The order matters: the lote must
        /// exist before the RPS, and InfRps before its Servico, Prestador and Tomador.
        /// </summary>
        private IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.EnviarLoteRpsEnvio enviarLoteRpsEnvio = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.EnviarLoteRpsEnvio();
            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRpsEnvio, nfse);
            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcInfRps tcRps = Gerar_Lista_tcRps(loteRps, nfse);
            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcDadosServico tcServico = Gerar_Servico(tcRps, nfse);
            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcIdentificacaoPrestador tcPrestador = Gerar_Prestador(tcRps, nfse);
            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcDadosTomador tcTomador = Gerar_Tomador(tcRps, nfse);

            return enviarLoteRpsEnvio;
        }

        /// <summary>
        /// Example: NumeroLote "57" gives id "L57" and NumeroLote "57". A null NumeroLote throws
        /// NullReferenceException at ToString.
        /// </summary>
        private IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcLoteRps Gerar_tcLoteRps(IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            //Cabeçalho da nfse
            enviarLoteRps.LoteRps = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcLoteRps();

            string CodNotaFiscal = nfse.NumeroLote;

            enviarLoteRps.LoteRps.id = string.Format("L{0}", CodNotaFiscal.ToString());

            nfse.NumeroLote = CodNotaFiscal.ToString();
            enviarLoteRps.LoteRps.NumeroLote = CodNotaFiscal.ToString();

            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcCpfCnpj tcCpfCnpj = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcCpfCnpj();

            // Pads to 14 digits and always tags the value as Cnpj. Example: a 13-digit value gains
            // one leading zero.
            tcCpfCnpj.Item = nfse.Emi_CPF_CNPJ.PadLeft(14, '0');
            tcCpfCnpj.ItemElementName = IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.ItemChoiceType.Cnpj;

            enviarLoteRps.LoteRps.CpfCnpj = tcCpfCnpj;

            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Matches the one-element ListaRps that Gerar_Lista_tcRps creates.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;


            return enviarLoteRps.LoteRps;
        }

        private IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcInfRps Gerar_Lista_tcRps(IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The integer form is used for the id and the Numero, and is written back to
            // nfse.NumeroRPS below.
            int NumeroRPS = ConversorHelper.Int(nfse.NumeroRPS);

            //Criando a lista de RPS
            loteRps.ListaRps = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcRps[1];
            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcRps rps = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcRps();
            loteRps.ListaRps[0] = rps;

            rps.InfRps = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcInfRps();

            rps.InfRps.id = string.Format("R{0}", NumeroRPS.ToString()); ;

            string Serie = nfse.SerieRPS;

            int TipoRPS = 1;
            // Falls back to 1 when TipoRPS does not parse. Convert.ToSByte throws
            // OverflowException for values outside -128..127, and the same holds for the
            // conversions below.
            TipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out TipoRPS) ? TipoRPS : 1;

            rps.InfRps.IdentificacaoRps = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcIdentificacaoRps
            {
                Numero = NumeroRPS.ToString(),
                Serie = Serie,
                Tipo = Convert.ToSByte(TipoRPS)
            };
            nfse.NumeroRPS = NumeroRPS.ToString(); //Para atualizar no Protheus o campo Z54_NUMRPS

            // Uses the local clock at the moment the lote is built, not a date stored on the
            // record.
            rps.InfRps.DataEmissao = DateTime.Now;
            // A missing natureza aborts before anything is serialized or sent.
            if(string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int Natureza = 1;
            // Non-numeric text falls back to 1.
            Natureza = int.TryParse(nfse.Emi_NaturezaOperacao, out Natureza) ? Natureza : 1;

            rps.InfRps.NaturezaOperacao = Convert.ToSByte(Natureza);

            int Optante = 2;
            // Non-numeric text falls back to 2.
            Optante = int.TryParse(nfse.Emi_OptanteSimplesNacional, out Optante) ? Optante : 2;

            rps.InfRps.OptanteSimplesNacional = Convert.ToSByte(Optante);
            rps.InfRps.IncentivadorCultural = 2;
            rps.InfRps.Status = 1; //1 - Normal, 2- Cancelado

            int Regime = 1;
            Regime = int.TryParse(nfse.Emi_RegimeEspecialTributacao, out Regime) ? Regime : 1;

            // A value of zero or blank leaves RegimeEspecialTributacaoSpecified false, so the
            // serializer leaves the element out.
            rps.InfRps.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                rps.InfRps.RegimeEspecialTributacaoSpecified = true;

            return rps.InfRps;
        }

        private IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcDadosServico Gerar_Servico(IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcInfRps infRps, CAD_NFSe nfse)
        {
            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcDadosServico servico = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcDadosServico();
            infRps.Servico = servico;

            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcValores valores = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcValores();
            servico.Valores = valores;

            // The service total goes through FormatHelper.Valor and ConversorHelper.Decimal before
            // it is assigned.
            valores.ValorServicos = ConversorHelper.Decimal(Formatacao.Valor(nfse.Valor_Total_Servicos, 2, 2));
            valores.ValorDeducoes = nfse.Outras_Deducoes;
            // XmlSerializer writes an optional element only when its Specified flag is true.
            // Deductions, PIS, Cofins, INSS and CSLL are written even when zero, while IR, other
            // retentions and retained ISS appear only when positive.
            valores.ValorDeducoesSpecified = true;
            valores.ValorPis = nfse.PIS;
            valores.ValorPisSpecified = true;
            valores.ValorCofins = nfse.Cofins;
            valores.ValorCofinsSpecified = true;
            valores.ValorInss = nfse.INSS;
            valores.ValorInssSpecified = true;
            valores.ValorIr = nfse.IRRF;
            valores.ValorIrSpecified = nfse.IRRF > 0 ? true : false;
            valores.ValorCsll = nfse.CSLL;
            valores.ValorCsllSpecified = true;
            // Example: ISSQN_Retido 15.30 gives 1. Zero or a negative value gives 2.
            valores.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2);
            valores.OutrasRetencoes = nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0 ? true : false;
            valores.BaseCalculo = ConversorHelper.Round(nfse.Base_Calculo, 2);
            valores.BaseCalculoSpecified = true;
            // A zero or negative rate is sent as 0.
            valores.Aliquota = nfse.AliquotaISS > 0 ? ConversorHelper.Round(nfse.AliquotaISS, 2) : 0;
            valores.AliquotaSpecified = true;
            valores.ValorLiquidoNfse = ConversorHelper.Round(nfse.Valor_Total_Liquido, 2);
            valores.ValorLiquidoNfseSpecified = true;
            valores.ValorIssRetido = ConversorHelper.Round(nfse.ISSQN_Retido, 2);
            valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > 0 ? true : false;
            valores.ValorIss = ConversorHelper.Round(nfse.ISSQN, 2);

            // Depends on IssRetido, which is computed above, so this check must stay after that
            // assignment.
            if (nfse.Emi_Cod_MunicipioIBGE == 4316907 && valores.IssRetido == 1) //para caxias do sul e ISS retido deve setar false
                valores.ValorIssSpecified = false;
            else
                valores.ValorIssSpecified = true;

            valores.DescontoCondicionado = 0;
            valores.DescontoCondicionadoSpecified = true;
            valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = true;

            // Example: "14.01" becomes "1401".
            servico.ItemListaServico = nfse.Cod_Servico.Replace(".", "");
            int CodigoCnae = 0;
            // A CNAE is sent only when it parses as a positive integer. Otherwise the element is
            // left out.
            if (int.TryParse(nfse.Emi_CNAE, out CodigoCnae))
            {
                if (CodigoCnae > 0)
                {
                    servico.CodigoCnae = CodigoCnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            // "D" in either case picks the issuer's municipality, and any other value picks the
            // incidence city. A null IncidenciaISSQN throws NullReferenceException.
            servico.MunicipioPrestacaoServico = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;

            //Alterado para chamar a descrição longa de produtos, 
            //A rotina é para apenas 1 layout, mas caso mude a rotina de colocar na descrição longa, 
            //apenas deverá remover o "false" e habilitar o código
            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            return servico;
        }

        /// <summary>
        /// Repeats the padded CNPJ and municipal registration already used in the lote header, so
        /// both places carry the same values.
        /// </summary>
        private IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcIdentificacaoPrestador Gerar_Prestador(IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcInfRps infRps, CAD_NFSe nfse)
        {
            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcIdentificacaoPrestador prestador = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcIdentificacaoPrestador();
            infRps.Prestador = prestador;

            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcCpfCnpj cpfCnpj = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcCpfCnpj();

            cpfCnpj.Item = nfse.Emi_CPF_CNPJ.PadLeft(14, '0');
            cpfCnpj.ItemElementName = IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.ItemChoiceType.Cnpj;

            prestador.CpfCnpj = cpfCnpj;

            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        private IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcDadosTomador Gerar_Tomador(IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcInfRps infRps, CAD_NFSe nfse)
        {
            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcDadosTomador tomador = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcDadosTomador();
            infRps.Tomador = tomador;

            string cpfCnpj = nfse.Cli_CPF_CNPJ;
            // The substitute value takes effect only when Cli_CPF_CNPJ is non-empty, because the
            // check below tests the original field.
            if (nfse.Cli_Estado == "EX")
                cpfCnpj = "12345678911";

            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                // Chooses the element by length: a value longer than 11 characters becomes Cnpj,
                // and 11 or fewer becomes CPF.
                tomador.IdentificacaoTomador = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcIdentificacaoTomador
                {
                    CpfCnpj = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcCpfCnpj
                    {
                        ItemElementName = (cpfCnpj.Count() > 11 ? IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.ItemChoiceType.Cnpj : IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.ItemChoiceType.CPF),
                        Item = cpfCnpj
                    }
                };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            if(nfse.Cli_Inscricao_Municipal != "")
            {
                // IdentificacaoTomador is created here when Cli_CPF_CNPJ was empty. A null
                // Cli_Inscricao_Municipal passes this check.
                if (tomador.IdentificacaoTomador == null)
                    tomador.IdentificacaoTomador = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcIdentificacaoTomador();
                tomador.IdentificacaoTomador.InscricaoMunicipal = nfse.Cli_Inscricao_Municipal;
            }

            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcEndereco endereco = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcEndereco();
            tomador.Endereco = endereco;

            endereco.Endereco = nfse.Cli_Logradouro;
            // An empty number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;
            endereco.Bairro = nfse.Cli_Bairro;

            if(nfse.Cli_Estado == "EX")
                endereco.Cidade = 99999;
            else
                endereco.Cidade = nfse.Cli_Cod_Municipio;

            endereco.CidadeSpecified = true;
            endereco.Estado = nfse.Cli_Estado;

            string sCEP = nfse.Cli_CEP;
            int nCEP = 0;
            // A CEP starting with "0" is left out entirely. A non-numeric CEP is also left out,
            // since CepSpecified keeps its default of false.
            if (string.IsNullOrEmpty(sCEP) || sCEP.Substring(0, 1) == "0")
            {
                endereco.CepSpecified = false;
            }
            else
            {
                if (int.TryParse(sCEP, out nCEP))
                {
                    endereco.Cep = nCEP;
                    endereco.CepSpecified = true;
                }
            }

            IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcContato contato = new IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio.tcContato();

            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone;

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                if (nfse.Cli_email.Contains(";"))
                {
                    // Only the first entry is sent; "a;b" sends "a".
                    string[] emails = nfse.Cli_email.Split(';');
                    contato.Email = emails[0];
                }
                else
                {
                    contato.Email = nfse.Cli_email;
                }
            }

            // Contato is always attached, even when neither phone nor email was set.
            tomador.Contato = contato;

            return tomador;
        }
    }
}
