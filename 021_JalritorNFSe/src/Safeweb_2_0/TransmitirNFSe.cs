/*
 * Builds one RPS declaration for a service invoice, signs it, sends it to the municipal web
 * service as a one-item lot, and records the reply on the invoice record. Transmitir_NFSe drives
 * the steps in order. GeraLote fills the lot object, and its Gerar_* helpers each attach one
 * section to the same declaration. The lot is then written to disk, reloaded, signed, saved again
 * and sent through Transmissao. ProcessaRetorno reads the reply into the CAD_NFSe, and a follow-up
 * query through ConsultaNFSe may then fill in the remaining fields.
 */
namespace Jalritor.NFS_e.Safeweb_2_0
{
    using Entidade;
    using Evvavex.Util;
    using Jalritor.NFS_e.Safeweb_2_0.Serializacao.servico_nfse;
    using Jalritor.NFS_e.UtilNfse;
    using ConversorHelper = Jalritor.NFS_e.ConversorHelper;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Security.Cryptography.X509Certificates;
    using System.Text;
    using System.Xml;
    using System.Xml.Serialization;

    internal class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {  
        }

        /// <summary>
        /// Each call overwrites the lot file for the same note and company pair, for example
        /// nfse_lote_123_4.xml under path_Arquivos.NFSe_Lote. That saved file is both the signing
        /// input and the signed copy kept afterwards.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            var lote = GeraLote(nfse);
            var arqLote = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var nomeArqLote = path_Arquivos.NFSe_Lote + @"\" + arqLote;

            XmlSerializer ser = new XmlSerializer(typeof(EnviarLoteRpsEnvio));
            var file = new FileStream(nomeArqLote, FileMode.Create);
            StreamWriter stream = new StreamWriter(file, Encoding.UTF8);
            // The serializer writes straight to the FileStream, so the file starts with an XML
            // declaration followed by the EnviarLoteRpsEnvio root.
            ser.Serialize(file, lote);
            file.Close();

            if (System.IO.File.Exists(nomeArqLote))
            {
                var doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(nomeArqLote);

                // Because the serialized file begins with the XML declaration, ChildNodes[1] is
                // the root element, and only the nodes below it are passed to
                // SubstituiCaracteresHTML.
                doc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();

                // These element names and the "Id" attribute must match the Ids set in GeraLote,
                // "R" plus the RPS number and "L" plus the lot number.
                List<string> lNos = new List<string>() { "InfDeclaracaoPrestacaoServico", "LoteRps" };
                AssinarNFSe assinatura = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                doc = assinatura.Assinar(doc, lNos, "Id");
                // Saving here replaces the unsigned file on disk with the signed document.
                doc.Save(nomeArqLote);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.EnviarLoteRpsEnvio(doc, nfse);

                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // Faz a coleta com parametros certos
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Parses the service reply into nfse. Protocolo and DataRecebimento are copied when
        /// present, and the status is set to success by default. Any Codigo element turns that into
        /// Inconformidade.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument myXML = new XmlDocument();
            myXML.LoadXml(xmlRetorno);

            //Retira o "caminho" da tag de retorno sucesso
            if (myXML.GetElementsByTagName("Protocolo").Count > 0) nfse.NumeroProtocolo = myXML.GetElementsByTagName("Protocolo")[0].InnerText;
            if (myXML.GetElementsByTagName("DataRecebimento").Count > 0) nfse.DataRecebimento = Convert.ToDateTime(myXML.GetElementsByTagName("DataRecebimento")[0].InnerText);
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            //Retira o "caminho" da tag de retorno com erro
            if (myXML.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string erro_código = string.Empty;
                string erro_mensagem = string.Empty;
                string erro_correcao = string.Empty;

                int cont = myXML.GetElementsByTagName("Codigo").Count;
                // Each error adds one line of the form "Erro:X | Mensagem:Y | Correção:Z" to the
                // existing SituacaoInfo. A newline goes only between errors, so two codes produce
                // two lines. Correcao is left empty for an entry that has no matching Correcao
                // element.
                for (int i = 0; i < cont; i++)
                {
                    erro_código = myXML.GetElementsByTagName("Codigo")[i].InnerText;
                    erro_mensagem = myXML.GetElementsByTagName("Mensagem")[i].InnerText;
                    erro_correcao = string.Empty;
                    if (myXML.GetElementsByTagName("Correcao").Count > i) erro_correcao = myXML.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erro_código, erro_mensagem, erro_correcao);
                }
                // Only the last code read by the loop decides the special cases below. For E92 the
                // status becomes Aguardando and the error text is replaced.
                if (erro_código.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
                // E10 or E010 overrides the error state as success, and the invoice is then
                // queried by RPS. Back in Transmitir_NFSe, a second query by lot runs if no
                // verification code came back.
                if (erro_código.Equals("E10") || erro_código.Equals("E010"))// SE O CODIGO FOR ESSE A NOTA FICA COMO AUTORIZADA
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    ConsultaNFSe consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }

        /// <summary>
        /// The lot and the declaration are filled in place. The Gerar_Tomador and Gerar_Servico
        /// steps read from nfse, and Gerar_Servico can throw before anything is written to disk.
        /// </summary>
        private EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio lote = new EnviarLoteRpsEnvio();
            tcLoteRps lot = Gerar_tcLoteRps(lote, nfse);

            tcInfDeclaracaoPrestacaoServico InfDPS = Gerar_Lista_tcRps(lot, nfse);
            Gerar_Servico(InfDPS, nfse);
            Gerar_Prestador(InfDPS, nfse);
            Gerar_Tomador(InfDPS, nfse);

            return lote;
        }

        /// <summary>
        /// The lot always carries exactly one RPS, and the emitter is always tagged as a CNPJ. For
        /// lot number 15, the Id becomes "L15".
        /// </summary>
        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();
            var numLote = nfse.NumeroLote;
            nfse.NumeroLote = numLote.ToString();
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", numLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numLote.ToString();
            enviarLoteRps.LoteRps.versao = "2.00";
            var cp = new tcCpfCnpj();
            cp.Item = nfse.Emi_CPF_CNPJ;
            cp.ItemElementName = ItemChoiceType.Cnpj;
            enviarLoteRps.LoteRps.CpfCnpj = cp;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        /// <summary>
        /// The RPS number goes through ConversorHelper.Int. The result is both the reference Id,
        /// for example "R42", and the value written back to nfse.NumeroRPS, so the record matches
        /// what was sent.
        /// </summary>
        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            var numRps = ConversorHelper.Int(nfse.NumeroRPS);

            var ListaRps = loteRps.ListaRps = new tcLoteRpsListaRps();
            ListaRps.Rps = new tcDeclaracaoPrestacaoServico();
            var InfDPS = ListaRps.Rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();

            InfDPS.Id = string.Format("R{0}", numRps.ToString());

            var Rps = InfDPS.Rps = new tcInfRps();
            var serie = nfse.SerieRPS;
            var tipo = 1;
            // A TipoRPS that does not parse falls back to 1. Convert.ToSByte throws for values
            // outside -128 to 127.
            tipo = int.TryParse(nfse.TipoRPS.ToString(), out tipo) ? tipo : 1;
            Rps.IdentificacaoRps = new tcIdentificacaoRps() { Numero = numRps.ToString(), Serie = serie, Tipo = Convert.ToSByte(tipo) };
            nfse.NumeroRPS = numRps.ToString();

            // The issue date is the local clock at build time, and the same value is reused below
            // as the competence date.
            Rps.DataEmissao = DateTime.Now;
            InfDPS.RegimeEspecialTributacao = Convert.ToSByte(ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // A regime of zero stays unflagged, so the element is left out of the XML.
            if (ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0) InfDPS.RegimeEspecialTributacaoSpecified = true;
            var optante = 2; // 2 - Não Optante
            // A non-numeric Simples Nacional flag falls back to 2.
            optante = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optante) ? optante : 2;
            InfDPS.OptanteSimplesNacional = Convert.ToSByte(optante);
            InfDPS.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);

            InfDPS.Competencia = Rps.DataEmissao;

            Rps.Status = 1; // 1 - Normal, 2 - Cancelado

            return InfDPS;
        }

        private tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var servico = infDps.Servico = new tcDadosServico();

            var valores = servico.Valores = new tcValoresDeclaracaoServico();
            // Each amount is rounded to two decimals through text in the current culture. For
            // example, 10.456 is formatted as "10.46" and parsed back as 10.46. The matching
            // Specified flag leaves zero amounts out of the XML.
            valores.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));
            valores.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0 ? true : false;
            valores.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            valores.ValorPisSpecified = nfse.PIS > 0 ? true : false;
            valores.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valores.ValorCofinsSpecified = nfse.Cofins > 0 ? true : false;
            valores.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            valores.ValorInssSpecified = nfse.INSS > 0 ? true : false;
            valores.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valores.ValorIrSpecified = nfse.IRRF > 0 ? true : false;
            valores.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valores.ValorCsllSpecified = nfse.CSLL > 0 ? true : false;
            valores.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0 ? true : false;

            // Any value other than "T", in any letter case, maps to 2.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                servico.ResponsavelRetencao = 1; // 1=Tomador, 2=Intermediário/Prestador;
            }
            else
            {
                servico.ResponsavelRetencao = 2; // 1=Tomador, 2=Intermediário/Prestador;
            }
            // The responsible party is only sent when some ISSQN is withheld.
            servico.ResponsavelRetencaoSpecified = nfse.ISSQN_Retido > 0 ? true : false;

            //O preenchimento deste campo é obrigatório para todos os municípios localizados no mesmo Estado do Município onde esta instalado o provedor. Para os municípios de outros Estados é opcional de acordo com as definições do provedor.
            servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            // "D" places the tax incidence in the emitter's own municipality. Any other value uses
            // the separately stored IBGE incidence city.
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;

            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2); // 1-Sim, 2-Não
            valores.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            valores.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            valores.ValorIssSpecified = true;
            valores.AliquotaSpecified = true;
            valores.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0 ? true : false;
            // The conditional discount is always zero here, so its Specified flag stays false and
            // the element is never sent.
            valores.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0 ? true : false;
            servico.ItemListaServico = nfse.Cod_Servico;

            var cnae = 0;
            // The CNAE is only sent when it parses as a positive integer. Empty or non-numeric
            // values are skipped.
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0) { servico.CodigoCnae = cnae; servico.CodigoCnaeSpecified = true; }
            }

            // Obrigatório para as cidades de ISS Fixo e opcional para as cidades de ISS Variáveis
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);
            // A missing nature of operation aborts the whole lot build. A value that is present
            // but not numeric falls back to exigibility 1.
            if (String.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
            {
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");
            }
            var exigibilidadeISS = 1;
            exigibilidadeISS = int.TryParse(nfse.Emi_NaturezaOperacao, out exigibilidadeISS) ? exigibilidadeISS : 1;
            servico.ExigibilidadeISS = Convert.ToSByte(exigibilidadeISS);

            return servico;
        }

        /// <summary>
        /// Uses the same emitter CNPJ and municipal registration as the lot header, tagged the same
        /// way.
        /// </summary>
        private tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var prestador = infDps.Prestador = new tcIdentificacaoPrestador();

            tcCpfCnpj cpfCnpj = new tcCpfCnpj();
            cpfCnpj.Item = nfse.Emi_CPF_CNPJ;
            cpfCnpj.ItemElementName = ItemChoiceType.Cnpj;
            prestador.CpfCnpj = cpfCnpj;
            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            return prestador;
        }

        private tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps, CAD_NFSe nfse)
        {
            var tomador = infDps.Tomador = new tcDadosTomador();
            // The taker identification is omitted when there is no document. More than 11
            // characters are tagged as a CNPJ, for example 14 digits, and anything up to 11 is
            // tagged as a CPF.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                tomador.IdentificacaoTomador = new tcIdentificacaoTomador() { CpfCnpj = new tcCpfCnpj() { ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Cli_CPF_CNPJ } };
            }

            tomador.RazaoSocial = nfse.Cli_RazaoSocial;
            var endereco = tomador.Endereco = new tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;
            // A missing street number is sent as "1".
            if (!string.IsNullOrEmpty(nfse.Cli_Numero)) endereco.Numero = nfse.Cli_Numero;
            else endereco.Numero = "1";
            if (!string.IsNullOrEmpty(nfse.Cli_Complemento)) endereco.Complemento = nfse.Cli_Complemento;
            endereco.Bairro = nfse.Cli_Bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;
            endereco.Uf = nfse.Cli_Estado;
            endereco.Cep = nfse.Cli_CEP;

            var contato = new tcContato();
            // Only parentheses, hyphens and underscores are removed from the phone number, so
            // "(11) 9999-0000" becomes "11 99990000" with its space kept.
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone)) contato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty);
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // When several addresses are separated by semicolons, only the first one is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    var emails = nfse.Cli_email.Split(';');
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
