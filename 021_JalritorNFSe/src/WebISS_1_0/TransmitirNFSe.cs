/*
 * Builds one WebISS 1.0 batch holding a single RPS for one invoice, then writes, signs and sends
 * it, and records the answer on that same invoice. GeraLote fills the serialization tree in steps:
 * lot first, then the RPS, then service, provider and taker on that RPS. Transmitir_NFSe
 * serializes the tree to a file, reloads and reshapes it, signs it, saves it again and passes it
 * to Transmissao. The reply goes to ProcessaRetorno. The builders and ProcessaRetorno all write
 * back into the same CAD_NFSe, and that object is then handed to ConsultaNFSe for any follow-up
 * query.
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
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.WebISS_1_0.Serializacao.servico_enviar_lote_rps_envio;
using ConversorHelper = Jalritor.NFS_e.ConversorHelper;

namespace Jalritor.NFS_e.WebISS_1_0
{
    /// <summary>
    /// Sends the RPS batch to WebISS 1.0 (ABRASF 1.0), the way its cancellation and queries talk to
    /// the service: the batch is built from the invoice like the other ABRASF 1.0 providers', written
    /// to the batch folder without the serializer's namespace declarations, its InfRps and LoteRps
    /// signed by Id and sent through Transmissao.EnviarLoteRpsEnvio. The answer gives the protocol or
    /// the errors; a batch taken without a verification code is followed by a status query.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        /// <summary>
        /// The service settings go to the base class; _servicoNfse, used when sending, is inherited
        /// from there.
        /// </summary>
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        { }

        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            EnviarLoteRpsEnvio enviarLoteRpsEnvio = GeraLote(nfse);

            // The file name depends only on invoice number and company code. Resending the same
            // invoice reuses the name, and FileMode.Create truncates the earlier file.
            var nom_arquivo = $"nfse_lote_{nfse.NumeroNota}_{nfse.CodEmpresas}.xml";
            var endArquivo = path_Arquivos.NFSe_Lote + "\\" + nom_arquivo;
            var serializer = new XmlSerializer(typeof(EnviarLoteRpsEnvio));
            Stream stream = new FileStream(endArquivo, FileMode.Create);
            serializer.Serialize(stream, enviarLoteRpsEnvio);
            // The stream must be closed before xmlDoc.Load reopens the same path.
            stream.Close();

            if (File.Exists(endArquivo))
            {
                var xmlDoc = new XmlDocument { PreserveWhitespace = false };
                xmlDoc.Load(endArquivo);
                // Removes the xsd and xsi declarations that XmlSerializer adds to the root. The
                // match is literal, so the text is left unchanged unless both appear in exactly
                // this order and spacing. Assigning InnerXml reparses the document.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");

                // ChildNodes[0] is the XML declaration written by Serialize, so index 1 is the
                // EnviarLoteRpsEnvio root, whose children are passed on.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // Both elements are referenced by their Id attribute: InfRps carries "R" plus the
                // RPS number, and LoteRps carries "L" plus the lot number.
                var listaTags = new List<string>() { "InfRps", "LoteRps" };
                var asi = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmlDoc = asi.Assinar(xmlDoc, listaTags, "Id");
                // The signed document replaces the unsigned file, so the file on disk matches what
                // is sent.
                xmlDoc.Save(endArquivo);

                var envia = new Transmissao(_servicoNfse, certificado);
                var xmlRetorno = envia.EnviarLoteRpsEnvio(xmlDoc);

                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // Runs after ProcessaRetorno has set Situacao. A reply with only a protocol leaves
                // the invoice successful with no verification code, so the status query runs.
                // After E92 the status is Aguardando, so it runs as well. After E10, it runs too
                // if the RPS query did not fill the code.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
            }
        }

        /// <summary>
        /// Protocol and receipt date are kept; each Codigo is recorded with its Mensagem and
        /// Correcao. E92 means the RPS waits for conversion; E10 means it is already an invoice,
        /// which is then read by RPS.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // The text is cleaned first, because LoadXml throws on input that is not well-formed
            // XML.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            var xmlRetornoDoc = new XmlDocument();
            xmlRetornoDoc.LoadXml(xmlRetorno);
            // GetElementsByTagName searches the whole reply, so the first Protocolo anywhere in it
            // is taken.
            if (xmlRetornoDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlRetornoDoc.GetElementsByTagName("Protocolo")[0].InnerText;
            if (xmlRetornoDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlRetornoDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Success is the default and is replaced as soon as the reply carries any Codigo.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (xmlRetornoDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string codigo = string.Empty;
                int total = xmlRetornoDoc.GetElementsByTagName("Codigo").Count;
                for (int i = 0; i < total; i++)
                {
                    codigo = xmlRetornoDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    // Messages and corrections are paired with codes by position. With two Codigo
                    // and one Correcao, the second line gets an empty correction.
                    string mensagem = xmlRetornoDoc.GetElementsByTagName("Mensagem").Count > i ? xmlRetornoDoc.GetElementsByTagName("Mensagem")[i].InnerText : string.Empty;
                    string correcao = xmlRetornoDoc.GetElementsByTagName("Correcao").Count > i ? xmlRetornoDoc.GetElementsByTagName("Correcao")[i].InnerText : string.Empty;
                    // Entries are appended to whatever SituacaoInfo already holds, one per line.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                // After the loop, codigo holds only the last code, so that code alone decides the
                // outcome. With E92 followed by another code, the result stays Inconformidade. E92
                // replaces the error text completely.
                if (codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                else if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }

        #region --- Métodos Privados ---

        /// <summary>
        /// The order matters. Gerar_tcLoteRps attaches the lot, and Gerar_Lista_tcRps creates the
        /// single InfRps that the next three calls fill.
        /// </summary>
        EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio enviarLoteRpsEnvio = new EnviarLoteRpsEnvio();
            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRpsEnvio, nfse);
            tcInfRps infRps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infRps, nfse);
            Gerar_Prestador(infRps, nfse);
            Gerar_Tomador(infRps, nfse);

            return enviarLoteRpsEnvio;
        }

        tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            // The lot number is used as stored. A null value throws NullReferenceException at the
            // ToString calls below.
            string idLote = nfse.NumeroLote;

            nfse.NumeroLote = idLote.ToString();
            enviarLoteRps.LoteRps.Id = String.Format("L{0}", idLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = idLote.ToString();
            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Fixed at 1 to match the one-element ListaRps that Gerar_Lista_tcRps creates.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        tcInfRps Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // The number's decimal text becomes Id, Numero and, at the write-back below,
            // nfse.NumeroRPS, so the invoice holds the same text that was sent.
            int numeroRPS = ConversorHelper.Int(nfse.NumeroRPS);

            tcRps[] rps = loteRps.ListaRps = new tcRps[1];
            tcRps tcRps_temp;
            rps[0] = tcRps_temp = new tcRps();

            tcInfRps infRps_temp = tcRps_temp.InfRps = new tcInfRps();

            infRps_temp.Id = String.Format("R{0}", numeroRPS.ToString());

            string nfe_SerieRPS = nfse.SerieRPS;
            int nfe_tipoRPS = 1;
            // TryParse sets the out value to 0 on failure, so the ternary restores 1 for an
            // unparsable type. Convert.ToSByte throws OverflowException outside -128 to 127.
            nfe_tipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out nfe_tipoRPS) ? nfe_tipoRPS : 1;
            infRps_temp.IdentificacaoRps = new tcIdentificacaoRps { Numero = numeroRPS.ToString(), Serie = nfe_SerieRPS, Tipo = Convert.ToSByte(nfe_tipoRPS) };

            nfse.NumeroRPS = numeroRPS.ToString();
            // The emission date is the moment the batch is built, not a date taken from the
            // invoice.
            infRps_temp.DataEmissao = DateTime.Now;

            // An empty nature of operation stops the build. A non-numeric one falls back to 1.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            var nfe_naturezaOperacao = 1;
            nfe_naturezaOperacao = int.TryParse(nfse.Emi_NaturezaOperacao, out nfe_naturezaOperacao) ? nfe_naturezaOperacao : 1;
            infRps_temp.NaturezaOperacao = Convert.ToSByte(nfe_naturezaOperacao);

            // Zero is rejected, so the flag below is set for every positive regime.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) == 0)
            {
                throw new NFSeCustomException("É obrigatório informar o Regime Especial de Tributação, no cadastro da empresa! Verifique.");
            }

            infRps_temp.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infRps_temp.RegimeEspecialTributacaoSpecified = true;

            var optanteSimples = 2;
            // A value that is not numeric falls back to 2.
            optanteSimples = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimples) ? optanteSimples : 2;
            infRps_temp.OptanteSimplesNacional = Convert.ToSByte(optanteSimples);
            // Cultural incentive is always sent as 2 and status as 1.
            infRps_temp.IncentivadorCultural = 2;
            infRps_temp.Status = 1;

            return infRps_temp;
        }

        tcDadosServico Gerar_Servico(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosServico servico = infRps.Servico = new tcDadosServico();

            tcValores valores = servico.Valores = new tcValores();

            valores.ValorServicos = nfse.Valor_Total_Servicos;
            valores.ValorDeducoes = nfse.Outras_Deducoes;
            // Each optional amount is flagged only when greater than zero, so zero or negative
            // amounts are left out of the XML.
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0 ? true : false;
            valores.ValorPis = nfse.PIS;
            valores.ValorPisSpecified = nfse.PIS > 0 ? true : false;
            valores.ValorCofins = nfse.Cofins;
            valores.ValorCofinsSpecified = nfse.Cofins > 0 ? true : false;
            valores.ValorInss = nfse.INSS;
            valores.ValorInssSpecified = nfse.INSS > 0 ? true : false;
            valores.ValorIr = nfse.IRRF;
            valores.ValorIrSpecified = nfse.IRRF > 0 ? true : false;
            valores.ValorCsll = nfse.CSLL;
            valores.ValorCsllSpecified = nfse.CSLL > 0 ? true : false;
            // IssRetido is 1 when a retained ISS amount is positive, and 2 otherwise.
            valores.IssRetido = (nfse.ISSQN_Retido > 0) ? Convert.ToSByte(1) : Convert.ToSByte(2);
            valores.ValorIss = nfse.ISSQN;
            valores.ValorIssSpecified = true;
            valores.ValorIssRetido = nfse.ISSQN_Retido;
            valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > 0 ? true : false;
            valores.OutrasRetencoes = nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0 ? true : false;
            valores.BaseCalculo = nfse.Base_Calculo;
            valores.BaseCalculoSpecified = true;
            // A negative or zero rate goes out as 0. The rate is always written.
            valores.Aliquota = nfse.AliquotaISS > 0 ? nfse.AliquotaISS : 0;
            valores.AliquotaSpecified = true;
            valores.ValorLiquidoNfse = nfse.Valor_Total_Liquido;
            valores.ValorLiquidoNfseSpecified = true;
            valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0 ? true : false;
            // The conditional discount is always 0, so its flag is false and the element is never
            // emitted.
            valores.DescontoCondicionado = 0;
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0 ? true : false;

            servico.ItemListaServico = nfse.Cod_Servico;
            var cnae = 0;
            // CNAE is sent only when it parses as a positive int. Otherwise both the value and the
            // flag keep their defaults.
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0)
                {
                    servico.CodigoCnae = cnae;
                    servico.CodigoCnaeSpecified = true;
                } ;
            }

            if (!String.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            // An incidence of "D", in any case, uses the issuer's IBGE city; anything else uses
            // the incidence city. A null IncidenciaISSQN throws NullReferenceException.
            servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);
            
            return servico;
        }

        tcIdentificacaoPrestador Gerar_Prestador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcIdentificacaoPrestador prestador = infRps.Prestador = new tcIdentificacaoPrestador();

            prestador.Cnpj = nfse.Emi_CPF_CNPJ;
            // The registration is round-tripped through long: "00123" becomes "123", and text that
            // is not numeric becomes "0".
            long inscMunicipal = 0;
            inscMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscMunicipal) ? inscMunicipal : 0;
            prestador.InscricaoMunicipal = inscMunicipal.ToString();

            return prestador;
        }

        tcDadosTomador Gerar_Tomador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infRps.Tomador = new tcDadosTomador();

            // The taker's identification is added only when a document is present. More than 11
            // characters selects Cnpj, so 14 digits give Cnpj and 11 give Cpf.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador
                {
                    CpfCnpj = new tcCpfCnpj
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }
            tomador.RazaoSocial = nfse.Cli_RazaoSocial;


            tcEndereco endereco = tomador.Endereco = new tcEndereco();

            endereco.Endereco = nfse.Cli_Logradouro;
            // An empty street number is sent as "1".
            if (!String.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";

            if (!String.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;
            // Always flagged, so the city code is written even when it is 0.
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;
            endereco.Uf = nfse.Cli_Estado;

            String cep = nfse.Cli_CEP;
            int nfeCep = 0;
            // The CEP is sent only when it parses as an int, which happens only for digit-only
            // text.
            if (int.TryParse(cep, out nfeCep))
            {
                endereco.Cep = nfeCep;
                endereco.CepSpecified = true;
            }


            // Contato is attached even when both fields are empty, which serializes as an empty
            // element. The phone loses parentheses and hyphens but keeps spaces, so "(11)
            // 5555-0000" becomes "11 55550000".
            tcContato Contato = new tcContato();
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                Contato.Telefone = nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "");
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // When several addresses are separated by ';', only the first is kept.
                if (nfse.Cli_email.Contains(";"))
                {
                    var arr = nfse.Cli_email.Split(';');
                    Contato.Email = arr[0];
                }
                else
                {
                    Contato.Email = nfse.Cli_email;
                }
            }
            tomador.Contato = Contato;

            return tomador;
        }

        #endregion
    }
}
