/*
 * Builds a single-RPS batch from a CAD_NFSe record, writes it to an XML file, signs it, sends it
 * and records the web service reply on the same record. Transmitir_NFSe drives the sequence:
 * GeraLote assembles the serialization objects through the Gerar_ methods, each attaching its part
 * to the object it receives, and ProcessaRetorno then sets protocol, reception date, Situacao and
 * SituacaoInfo. The nfse instance is shared mutable state throughout: GeraLote writes NumeroLote
 * and NumeroRPS back into it, and the final consult reads the Situacao and Codigo_Verificacao left
 * by ProcessaRetorno, so the call order matters.
 */
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Publica_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Publica_1_0
{
    /// <summary>
    /// Sends batches in the Publica 1.00 layout; the _servicoNfse used to build Transmissao comes
    /// from the base class constructor.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        { }

        /// <summary>
        /// All work after serialization is gated on the batch file existing; if it does not, the
        /// method returns without sending and without touching Situacao.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            #region Serializa Dados

            // Cria lote de envio do objeto NFSe
            EnviarLoteRpsEnvio Lote = GeraLote(nfse);

            // For note 123 of company 5 this gives nfse_lote_123_5.xml, so resending the same note
            // overwrites the earlier file.
            string NomeArquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string PathArquivo = path_Arquivos.NFSe_Lote + "\\" + NomeArquivo;
            XmlSerializer mySerializer = new XmlSerializer(typeof(EnviarLoteRpsEnvio));

            // Cria Xml para envio do lote
            Stream s = new FileStream(PathArquivo, FileMode.Create);
            StreamWriter myWriter = new StreamWriter(s, Encoding.UTF8);
            mySerializer.Serialize(s, Lote);
            // The stream must be closed before the same path is reopened by XmlDocument.Load and
            // later overwritten by Save.
            s.Close();

            #endregion

            // Assina Xml do lote
            if (File.Exists(PathArquivo))
            {
                var xDoc = new XmlDocument();
                xDoc.PreserveWhitespace = false;
                xDoc.Load(PathArquivo);

                // Substitui caracteres inválidos para o XML
                TextoHelper.SubstituiCaracteresHTML(xDoc.ChildNodes[1].ChildNodes);

                // The element name and the "id" attribute passed to Assinar must match what
                // Gerar_Lista_tcRps sets on InfRps (for example id "R42").
                List<string> listaId = new List<string> { "InfRps" };

                AssinarNFSe assinarNfse = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xDoc = assinarNfse.Assinar(xDoc, listaId, "id");
                // Saving after signing keeps the file on disk identical to the signed document
                // that is transmitted.
                xDoc.Save(PathArquivo);

                #region Comunicação com o Serviço Web de Nfse

                Transmissao transmitir = new Transmissao(_servicoNfse, certificado);
                // The raw reply string is the only input ProcessaRetorno uses to decide the note's
                // new Situacao.
                string xmlRetorno = transmitir.EnviarLoteRpsEnvio(xDoc);

                #endregion

                /* Processa o retorno
                 * 1º - Verifica se houve algum erro e zera o XML de envio
                 * 2º - Se nada deu errado segue o processo normal e atualiza os registros pertinentes */
                ProcessaRetorno(xmlRetorno, nfse, certificado);

                // Caso a nota não tenha inconformidade insituação e tenha sido validada, faz uma consulta de rps. 

                #region Metodo de consulta de NFS-E

                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    // Runs only when ProcessaRetorno did not leave Inconformidade and no
                    // verification code is set, for example after an E92 reply that set
                    // Aguardando; the E10/E010 path may already have filled the code through its
                    // own consult.
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }

                #endregion
            }
        }

        #region Processa Retorno Web Service NFS-e

        /// <summary>
        /// Situacao starts as success and only the presence of a Codigo element turns it into
        /// Inconformidade; error lines are appended with +=, so any text already in SituacaoInfo
        /// stays ahead of the first error.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // Tratativas para o Serializador
            // Atualmente o fisco de São José retorna erros do Serializador incoerentes
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xDoc = new XmlDocument();
            // Tags are then looked up by name anywhere in the document, regardless of their
            // nesting in the reply.
            xDoc.LoadXml(xmlRetorno);

            // Atualiza numero do protocolo e codigo de verificao caso exista na tag correta. caso contrario mantem null (zerado)
            if (xDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xDoc.GetElementsByTagName("Protocolo")[0].InnerText;

            if (xDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);

            // Set unconditionally, so a reply with no Codigo element counts as success even
            // without a Protocolo.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            if (xDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string erro = string.Empty;

                string erroMensagem = string.Empty;
                string erroCorrecao = string.Empty;
                // Codigo and Mensagem are paired by position, and Correcao is used only if there
                // are at least i+1 of them; two errors produce two "Erro:... | Mensagem:... |
                // Correção:..." lines joined by a newline.
                for (int i = 0, count = xDoc.GetElementsByTagName("Codigo").Count; i < count; i++)
                {
                    erro = xDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    erroMensagem = xDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    erroCorrecao = string.Empty;

                    if (xDoc.GetElementsByTagName("Correcao").Count > i)
                        erroCorrecao = xDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erro, erroMensagem, erroCorrecao);
                }

                // Código do processamento deste web-service não salvar este retorno com o Situacao = Inconformidade
                if (erro.Equals("E92"))
                {
                    // Replaces the whole accumulated error text, and because Situacao is no longer
                    // Inconformidade the caller then consults the lot status.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                // An E10 or E010 last code is treated as success and the note is immediately
                // consulted by RPS.
                if (erro.Equals("E10") || erro.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }

        #endregion

        #region GERA LOTE

        /// <summary>
        /// Gerar_tcLoteRps must run first because it creates the LoteRps that Gerar_Lista_tcRps
        /// fills; the remaining three calls attach their parts to RPS and their return values are
        /// not used.
        /// </summary>
        private EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            EnviarLoteRpsEnvio enviarLoteRps = new EnviarLoteRpsEnvio();

            tcLoteRps loteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);

            tcInfRps RPS = Gerar_Lista_tcRps(loteRps, nfse);

            Gerar_Servico(RPS, nfse);

            Gerar_Prestador(RPS, nfse);

            Gerar_Tomador(RPS, nfse);

            return enviarLoteRps;
        }

        private tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            enviarLoteRps.LoteRps = new tcLoteRps();

            // The lot number is the local time to the second as 14 digits, so two batches built in
            // the same second get the same number.
            string Lote = DateTime.Now.ToString("yyyyMMddHHmmss");
            nfse.NumeroLote = Lote.ToString();
            enviarLoteRps.LoteRps.NumeroLote = Lote.ToString();

            enviarLoteRps.LoteRps.versao = "1.00";

            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            // Hyphens and spaces are removed, so "123-45 6" becomes "123456"; dots and other
            // characters stay.
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal.Replace("-", "").Replace(" ", "");

            // Número de RPS transmitido no lote;
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        private tcInfRps Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse)
        {
            // Lista de RPS
            loteRps.ListaRps = new tcRps[1];
            tcRps rps = new tcRps();

            // Converte Numeração do RPS para inteiro, para validar caso esteja com zeros a esquerda e salvar sem os zeros a esquerda 
            int numeroRPS = ConversorHelper.Int(nfse.NumeroRPS);
            loteRps.ListaRps[0] = rps;

            tcInfRps infRps = rps.InfRps = new tcInfRps();
            // The same normalized number feeds the signing id, IdentificacaoRps.Numero and the
            // value written back to nfse.NumeroRPS, so "00042" yields id "R42" and Numero "42".
            infRps.id = string.Format("R{0}", numeroRPS.ToString());

            // Identificação do RPS
            tcIdentificacaoRps identificacaoRps =
            infRps.IdentificacaoRps = new tcIdentificacaoRps();

            string serieRPS = nfse.SerieRPS;
            int tipoRPS = 1;

            // A TipoRPS whose text is not an integer falls back to 1; Convert.ToSByte below throws
            // for values outside -128 to 127.
            tipoRPS = (int.TryParse(nfse.TipoRPS.ToString(), out tipoRPS)) ? tipoRPS : 1;

            identificacaoRps.Numero = numeroRPS.ToString();
            identificacaoRps.Serie = serieRPS;
            identificacaoRps.Tipo = Convert.ToSByte(tipoRPS);

            nfse.NumeroRPS = numeroRPS.ToString();

            // Data e hora do RPS.
            infRps.DataEmissao = ConversorHelper.Date(DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss"));

            /* Descrição:
             * Código da Natureza da Operação.
             */
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int naturezaOperacao = 1;
            // A non-numeric code such as "A1" silently becomes 1 instead of failing.
            naturezaOperacao =
                (int.TryParse(nfse.Emi_NaturezaOperacao, out naturezaOperacao)) ? naturezaOperacao : 1;

            infRps.NaturezaOperacao =
                ConversorHelper.Int((decimal)naturezaOperacao);

            /* Descrição
             * Código da Enquadramento Tributário do Prestador. Deve conter um dos seguintes valores: 
             * 1 – Sim
             * 2 – Não 
             */
            int optanteSimplesNacional = 2;
            // Any value that does not parse, including null, falls back to 2.
            optanteSimplesNacional =
                (int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimplesNacional)) ? optanteSimplesNacional : 2;

            infRps.OptanteSimplesNacional = Convert.ToSByte(optanteSimplesNacional);

            /* Descrição:
             * Incentivador Cultural 
             * 1 – Sim 
             * 2 – Não 
             */
            infRps.IncentivadorCultural = 2;

            /* Descrição:
             * Código do Status do RPS
             * 1 – Normal
             * 2 – Cancelado.
             */
            infRps.Status = 1;

            return infRps;
        }

        /// <summary>
        /// Each optional amount is emitted only when its Specified flag is true, which here means
        /// the value is positive; ValorIss, BaseCalculo, Aliquota and ValorLiquidoNfse are always
        /// emitted, even when zero.
        /// </summary>
        private tcDadosServico Gerar_Servico(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosServico servico = infRps.Servico = new tcDadosServico();

            tcValores valores = servico.Valores = new tcValores();
            {
                // Valor total dos Serviços
                valores.ValorServicos = nfse.Valor_Total_Servicos;

                // Valor da Dedução do Serviço
                valores.ValorDeducoes = nfse.Outras_Deducoes;
                valores.ValorDeducoesSpecified = (nfse.Outras_Deducoes > 0);

                // Valor do PIS
                valores.ValorPis = nfse.PIS;
                valores.ValorPisSpecified = (nfse.PIS > 0);

                // Valor da COFINS
                valores.ValorCofins = nfse.Cofins;
                valores.ValorCofinsSpecified = (nfse.Cofins > 0);

                // Valor INSS
                valores.ValorInss = nfse.INSS;
                valores.ValorInssSpecified = (nfse.INSS > 0);

                // Valor do IR
                valores.ValorIr = nfse.IRRF;
                valores.ValorIrSpecified = (nfse.IRRF > 0);

                // Valor da CSLL
                valores.ValorCsll = nfse.CSLL;
                valores.ValorCsllSpecified = (nfse.CSLL > 0);

                // Retenção de Iss, 1 – Sim , 2 – Não 
                valores.IssRetido = (nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2));

                // Valor do ISS Calculado 
                valores.ValorIss = nfse.ISSQN;
                valores.ValorIssSpecified = true;

                // Valor do ISS Retido
                valores.ValorIssRetido = nfse.ISSQN_Retido;
                valores.ValorIssRetidoSpecified = (nfse.ISSQN_Retido > 0);

                // Valor de Outras Retenções
                valores.OutrasRetencoes = nfse.Outras_Retencoes;
                valores.OutrasRetencoesSpecified = (valores.OutrasRetencoes > 0);

                // Valor da Base de Cálculo
                valores.BaseCalculo = nfse.Base_Calculo;
                valores.BaseCalculoSpecified = true;

                // Valor da Alíquota do ISS;                
                valores.Aliquota = (nfse.AliquotaISS > 0 ? nfse.AliquotaISS : 0);
                valores.AliquotaSpecified = true;

                // Valor total da NFS-e.
                valores.ValorLiquidoNfse = nfse.Valor_Total_Liquido;
                valores.ValorLiquidoNfseSpecified = true;

                // Valor do Desconto Incondicionado
                valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
                valores.DescontoIncondicionadoSpecified = (valores.DescontoIncondicionado > 0);

                // Valor dos Descontos Condicionados
                valores.DescontoCondicionado = 0;
                // Always false here, since the value is fixed at zero.
                valores.DescontoCondicionadoSpecified = (valores.DescontoCondicionado > 0);
            }

            /* Descrição:
             * Código da Lista de Serviço.
             *  Ex.: 
             *   0101
             *   0102
             *   0103
             */
            servico.ItemListaServico = nfse.Cod_Servico;

            // Código IBGE do Municípío do outro incidendicênciado
            servico.CodigoMunicipio = (nfse.IncidenciaISSQN.ToUpper() == "D") ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;

            // Discriminação dos serviços prestados na nota fiscal de serviço.
            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // Informações Complementares
            servico.InformacoesComplementares = nfse.MensagemAdicional;

            return servico;
        }

        private tcIdentificacaoPrestador Gerar_Prestador(tcInfRps infRps, CAD_NFSe nfse)
        {
            // Item receives the CPF/CNPJ text as stored, without removing punctuation.
            tcIdentificacaoPrestador prestador = infRps.Prestador = new tcIdentificacaoPrestador();

            prestador.Item = nfse.Emi_CPF_CNPJ;

            if (!string.IsNullOrEmpty(nfse.Emi_Inscricao_Municipal))
                prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal.Replace("-", "").Replace(" ", "");
            else
                prestador.InscricaoMunicipal = "0";

            return prestador;
        }

        /// <summary>
        /// The taker's identification block is added only when a CPF/CNPJ is present; the address
        /// and contact blocks are always attached.
        /// </summary>
        private tcDadosTomador Gerar_Tomador(tcInfRps infRps, CAD_NFSe nfse)
        {
            tcDadosTomador tomador = infRps.Tomador = new tcDadosTomador();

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

            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";

            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;

            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            // Municipality code and CEP are always emitted, even when they hold default values.
            endereco.CodigoMunicipioSpecified = true;

            endereco.Uf = nfse.Cli_Estado;

            endereco.Cep = nfse.Cli_CEP;
            endereco.CepSpecified = true;

            tcContato contato = new tcContato();

            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "").Replace(" ", "");

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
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
            else
                contato.Email = null;

            // The contact is attached even when both phone and email are empty.
            tomador.Contato = contato;
            return tomador;
        }

        #endregion
    }
}
