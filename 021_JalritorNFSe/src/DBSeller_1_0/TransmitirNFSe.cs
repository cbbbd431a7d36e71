/*
 * Turns one CAD_NFSe record into a signed RPS lot, sends it, and writes the outcome back onto the
 * same record. Transmitir_NFSe builds the serializable request through GeraLote and its Gerar_*
 * helpers, writes it to a file, reloads and cleans it, signs it, saves the signed copy over the
 * file and submits it through Transmissao. ProcessaRetorno then sets protocol, reception date,
 * Situacao and SituacaoInfo from the reply and may start a follow-up query. The builders also
 * overwrite nfse.NumeroLote and nfse.NumeroRPS with the values actually sent.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

namespace Jalritor.NFS_e.DBSeller_1_0
{
    class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(Entidade.SIS_ServicoNFSe servicoNfse) : base(servicoNfse) { }
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            var envioNfseLote = GeraLote(nfse);
            // FileMode.Create overwrites any earlier file with the same note number and company
            // code, so a repeated send replaces the previous lot file.
            var name = $"nfse_lote_{nfse.NumeroNota}_{nfse.CodEmpresas}.xml";
            var localizacaoArquivo = path_Arquivos.NFSe_Lote + "\\" + name;

            var serializer = new System.Xml.Serialization.XmlSerializer(typeof(Serializacao.Servico_nfse.EnviarLoteRpsEnvio));

            System.IO.Stream file = new System.IO.FileStream(localizacaoArquivo, System.IO.FileMode.Create);
            System.IO.StreamWriter writer = new System.IO.StreamWriter(file, Encoding.UTF8);
            // XmlSerializer writes its own XML declaration and the xsd/xsi namespace declarations;
            // the steps after reloading strip these out.
            serializer.Serialize(file, envioNfseLote);
            file.Close();


            // If the file is missing after saving, the method returns without sending and without
            // changing nfse.
            if (System.IO.File.Exists(localizacaoArquivo))
            {
                XmlDocument xmldoc = new XmlDocument() { PreserveWhitespace = false };
                xmldoc.Load(localizacaoArquivo);

                // ChildNodes[1] is the root element, because node 0 is the declaration the
                // serializer wrote.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmldoc.ChildNodes[1].ChildNodes);

                // Each InnerXml assignment reparses the whole document. Removing the declaration
                // and the xsd/xsi declarations happens before signing, so the signature covers the
                // markup that is actually sent.
                xmldoc.InnerXml = xmldoc.InnerXml.Replace("<?xml version=\"1.0\"?>", String.Empty);
                xmldoc.InnerXml = xmldoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", String.Empty);
                xmldoc.InnerXml = xmldoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", String.Empty);


                // The element names InfRps and LoteRps are signed through their "id" attribute,
                // which matches the "R..." and "L..." values set in the builders.
                List<string> listaSignTags = new List<string>() { "InfRps", "LoteRps" };
                AssinarNFSe assinarNFSe = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmldoc = assinarNFSe.Assinar(xmldoc, listaSignTags, "id");
                xmldoc.Save(localizacaoArquivo);

                var transmissao = new Transmissao(_servicoNfse, certificado);
                var retorno = transmissao.EnviarLoteRpsEnvio(xmldoc, nfse.tipopAmbiente);
                ProcessaRetorno(retorno, nfse, certificado);

                //consultar nfse
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // The reply is assumed to be a success unless it contains at least one Codigo element.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            if (doc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = doc.GetElementsByTagName("Protocolo")[0].InnerText;

            if (doc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(doc.GetElementsByTagName("DataRecebimento")[0].InnerText);


            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string codigoErro = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                // Codigo, Mensagem and Correcao are paired by position. A Mensagem is read for
                // each Codigo, while Correcao may be missing and then counts as empty. Lines are
                // appended to the existing SituacaoInfo: two errors add "Erro:E1 | …" and, after a
                // line break, "Erro:E2 | …".
                for (int i = 0, count = doc.GetElementsByTagName("Codigo").Count; i < count; i++)
                {
                    codigoErro = doc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = doc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = string.Empty;
                    if (doc.GetElementsByTagName("Correcao").Count > i)
                        correcao = doc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += $"Erro:{codigoErro} | Mensagem:{mensagem} | Correção:{correcao}";
                }

                // Only the last code in the reply decides these overrides, because codigoErro
                // keeps the final iteration's value. E92 replaces the whole error text with the
                // waiting message.
                if (codigoErro.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }


                // E10 or E010 turns the rejection into success and replaces SituacaoInfo; the
                // query by RPS then confirms the note.
                if (codigoErro.Equals("E10") || codigoErro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    //Consulta a NF para confirmar o sucesso
                    new ConsultaNFSe().
                        Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }


        #region [ Gerar Envio ]

        /// <summary>
        /// Order matters here. Gerar_tcLoteRps creates LoteRps, and Gerar_Lista_tcRps attaches the
        /// single RPS and returns its InfRps. The remaining three builders fill that InfRps,
        /// despite the variable's name.
        /// </summary>
        private Serializacao.Servico_nfse.EnviarLoteRpsEnvio GeraLote(Entidade.CAD_NFSe nfse)
        {
            var enviarLoteRps = new Serializacao.Servico_nfse.EnviarLoteRpsEnvio();

            var loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);
            var listaTcRps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(listaTcRps, nfse);
            Gerar_Prestador(listaTcRps, nfse);
            Gerar_Tomador(listaTcRps, nfse);

            return enviarLoteRps;
        }
        private Serializacao.Servico_nfse.tcLoteRps Gerar_tcLoteRps(Serializacao.Servico_nfse.EnviarLoteRpsEnvio enviarLoteRps, Entidade.CAD_NFSe nfse)
        {

            enviarLoteRps.LoteRps = new Serializacao.Servico_nfse.tcLoteRps();
            // Keeps the first two characters and everything from index 8 on, so "2024000000123"
            // becomes "20" + "00123" = "2000123". A NumeroLote shorter than 8 characters throws
            // ArgumentOutOfRangeException.
            string lote = nfse.NumeroLote.Substring(0, 2) + nfse.NumeroLote.Substring(8);

            enviarLoteRps.LoteRps.versao = "1.00";
            // The shortened number is written back to nfse, so the stored lot number matches the
            // one sent.
            nfse.NumeroLote = lote.ToString();
            enviarLoteRps.LoteRps.id = $"L{lote.ToString()}";
            enviarLoteRps.LoteRps.NumeroLote = lote.ToString();
            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // QuantidadeRps is 1, matching the one-element ListaRps created below.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;


            return enviarLoteRps.LoteRps;
        }


        private Serializacao.Servico_nfse.tcInfRps Gerar_Lista_tcRps(
            Serializacao.Servico_nfse.tcLoteRps loteRps
            , Entidade.CAD_NFSe nfse)
        {
            int rps = Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS);

            var listaRps = loteRps.ListaRps = new Serializacao.Servico_nfse.tcRps[1];

            var tcRps = new Serializacao.Servico_nfse.tcRps();
            listaRps[0] = tcRps;

            var InfRps = tcRps.InfRps = new Serializacao.Servico_nfse.tcInfRps();


            InfRps.id = $"R{rps.ToString()}";

            string numeroSerie = nfse.SerieRPS;
            int tipoRPS = 1;
            // An unparsable TipoRPS falls back to 1. Convert.ToSByte throws OverflowException for
            // values outside −128..127.
            tipoRPS = int.TryParse(nfse.TipoRPS.ToString(), out tipoRPS) ? tipoRPS : 1;
            InfRps.IdentificacaoRps = new Serializacao.Servico_nfse.tcIdentificacaoRps()
            {
                Numero = rps.ToString(),
                Serie = numeroSerie,
                Tipo = Convert.ToSByte(tipoRPS)
            };
            // nfse.NumeroRPS is overwritten with the decimal text of rps, so the stored RPS number
            // equals the one in IdentificacaoRps.
            nfse.NumeroRPS = rps.ToString();

            // The emission date is the local time when the lot is built, not a date taken from
            // nfse.
            InfRps.DataEmissao = System.DateTime.Now;

            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");


            int NaturezaOperacao = 1;
            // The text passes through SomenteNumeros before parsing; a result that cannot be
            // parsed falls back to 1.
            NaturezaOperacao = int.TryParse(
                Evvavex.Util.TextoHelper.SomenteNumeros(nfse.Emi_NaturezaOperacao), out NaturezaOperacao) ? NaturezaOperacao : 1;
            InfRps.NaturezaOperacao = Convert.ToSByte(NaturezaOperacao);

            int OptanteSimplesNacional = 2;
            // OptanteSimplesNacional defaults to 2 when the field is not a plain integer.
            OptanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out OptanteSimplesNacional) ? OptanteSimplesNacional : 2;
            InfRps.OptanteSimplesNacional = Convert.ToSByte(OptanteSimplesNacional);

            InfRps.IncentivadorCultural = 2;
            InfRps.Status = 1;

            return InfRps;
        }

        /// <summary>
        /// Each XxxSpecified flag tells XmlSerializer whether to emit the optional element. Most
        /// amounts are emitted only when they are greater than zero, while ValorIss, BaseCalculo,
        /// Aliquota and ValorLiquidoNfse are always sent.
        /// </summary>
        private Serializacao.Servico_nfse.tcDadosServico Gerar_Servico(Serializacao.Servico_nfse.tcInfRps infRps, CAD_NFSe nfse)
        {
            var Servico = new Serializacao.Servico_nfse.tcDadosServico();
            infRps.Servico = Servico;
            var Valores = Servico.Valores = new Serializacao.Servico_nfse.tcValores();

            Valores.ValorServicos = nfse.Valor_Total_Servicos;
            Valores.ValorDeducoes = nfse.Outras_Deducoes;

            Valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;
            Valores.ValorPis = nfse.PIS;

            Valores.ValorPisSpecified = nfse.PIS > 0;
            Valores.ValorCofins = nfse.Cofins;
            Valores.ValorCofinsSpecified = nfse.Cofins > 0;
            Valores.ValorInss = nfse.INSS;
            Valores.ValorInssSpecified = nfse.INSS > 0;
            Valores.ValorIr = nfse.IRRF;
            Valores.ValorIrSpecified = nfse.IRRF > 0;
            Valores.ValorCsll = nfse.CSLL;
            Valores.ValorCsllSpecified = nfse.CSLL > 0;

            // IssRetido is 1 when any ISS amount is retained and 2 otherwise.
            Valores.IssRetido = nfse.ISSQN_Retido > 0 ?
                Convert.ToSByte(1) : Convert.ToSByte(2);

            Valores.ValorIss = nfse.ISSQN;
            Valores.ValorIssSpecified = true;

            Valores.ValorIssRetido = nfse.ISSQN_Retido;
            Valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > 0;

            Valores.OutrasRetencoes = nfse.Outras_Retencoes;
            Valores.OutrasRetencoesSpecified = Valores.OutrasRetencoes > 0;
            Valores.BaseCalculo = nfse.Base_Calculo;
            Valores.BaseCalculoSpecified = true;
            // A negative rate is sent as 0.
            Valores.Aliquota = nfse.AliquotaISS > 0 ? nfse.AliquotaISS : 0;
            Valores.AliquotaSpecified = true;
            Valores.ValorLiquidoNfse = nfse.Valor_Total_Liquido;
            Valores.ValorLiquidoNfseSpecified = true;
            Valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            Valores.DescontoIncondicionadoSpecified = Valores.DescontoIncondicionado > 0;
            Valores.DescontoCondicionado = 0;
            Valores.DescontoCondicionadoSpecified = Valores.DescontoCondicionado > 0;


            Servico.ItemListaServico = nfse.Cod_Servico;


            int CodigoCnae = 0;
            // The CNAE code is emitted only when it parses as a positive integer.
            if (int.TryParse(nfse.Emi_CNAE, out CodigoCnae))
            {
                if (CodigoCnae > 0)
                {
                    Servico.CodigoCnae = CodigoCnae;
                    Servico.CodigoCnaeSpecified = true;
                }
            }

            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                Servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            // IncidenciaISSQN "D", in either case, picks the issuer's IBGE code; any other value
            // picks the incidence city's code.
            Servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ?
                nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            

            Servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            return Servico;
        }

        private Serializacao.Servico_nfse.tcIdentificacaoPrestador Gerar_Prestador(
            Serializacao.Servico_nfse.tcInfRps infRps, Entidade.CAD_NFSe nfse)
        {
            var Prestador = infRps.Prestador = new Serializacao.Servico_nfse.tcIdentificacaoPrestador();

            Prestador.Cnpj = nfse.Emi_CPF_CNPJ;

            long institMunicipal = 0;
            // The municipal registration is sent as the digits of a long, so "00123" becomes "123"
            // and a non-numeric value becomes "0".
            institMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out institMunicipal) ? institMunicipal : 0;
            Prestador.InscricaoMunicipal = institMunicipal.ToString();


            return Prestador;
        }


        private Serializacao.Servico_nfse.tcDadosTomador Gerar_Tomador(Serializacao.Servico_nfse.tcInfRps infRps, CAD_NFSe nfse)
        {
            var Tomador = infRps.Tomador = new Serializacao.Servico_nfse.tcDadosTomador();


            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                Tomador.IdentificacaoTomador = new Serializacao.Servico_nfse.tcIdentificacaoTomador()
                {
                    CpfCnpj = new Serializacao.Servico_nfse.tcCpfCnpj()
                    {
                        ItemElementName = nfse.Cli_CPF_CNPJ.Count() > 11 ?
                            Serializacao.Servico_nfse.ItemChoiceType.Cnpj :
                            Serializacao.Servico_nfse.ItemChoiceType.Cpf,
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }
            Tomador.RazaoSocial = nfse.Cli_RazaoSocial;


            var Endereco = Tomador.Endereco = new Serializacao.Servico_nfse.tcEndereco();
            
                Endereco.Endereco = nfse.Cli_Logradouro;
            // An empty house number is sent as "1".
            if(!string.IsNullOrEmpty(nfse.Cli_Numero))
            Endereco.Numero = nfse.Cli_Numero;
            else Endereco.Numero = "1";

            if(!string.IsNullOrEmpty(nfse.Cli_Complemento))
            Endereco.Complemento = nfse.Cli_Complemento;
            
                Endereco.Bairro = nfse.Cli_Bairro;
            Endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            Endereco.CodigoMunicipioSpecified = true;
            Endereco.Uf = nfse.Cli_Estado;

            string cep = nfse.Cli_CEP;
            int cepN = 0;
            // The CEP is sent only if the text parses as an int, so "12345-678" is omitted.
            if (int.TryParse(cep, out cepN))
            {
                Endereco.Cep = cepN;
                Endereco.CepSpecified = true;
            }
            var Contato = new Serializacao.Servico_nfse.tcContato();
            // Only parentheses and hyphens are removed, so "(11) 1234-5678" becomes "11 12345678".
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                Contato.Telefone = nfse.Cli_Telefone
                    .Replace("(", "")
                    .Replace(")", "")
                    .Replace("-", "");
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Of a semicolon-separated list, only the first address is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    var split = nfse.Cli_email.Split(';');
                    Contato.Email = split[0];

                }
                else
                {
                    Contato.Email = nfse.Cli_email;
                }
            }
            Tomador.Contato = Contato;
            return Tomador;
        }
        #endregion
    }
}
