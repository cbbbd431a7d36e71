/*
 * Builds a single-RPS batch from a CAD_NFSe, writes it to disk as XML, signs it, sends it to the
 * BHISS service and copies the reply back onto the same CAD_NFSe. Transmitir_NFSe drives the whole
 * flow: GeraLote fills the serializable tree through the Gerar_* helpers, and each helper hangs
 * its node on the one before it. ProcessaRetorno and the follow-up queries write their results
 * into the nfse object. That object is shared state, so its Situacao, SituacaoInfo and
 * Codigo_Verificacao after one step decide what the next step does.
 */
using Jalritor.NFS_e.BHISS_1_0.Serializacao.servico_nfse;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Serialization;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.NFS_e.BHISS_1_0
{
    internal class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        {
        }

        /// <summary>
        /// Entry point for one note. The batch file is written, reloaded, signed, saved again and
        /// only then sent. After the reply is processed, a status query runs unless the note ended
        /// in Inconformidade or already has a verification code.
        /// </summary>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Serializacao.servico_nfse.EnviarLoteRpsEnvio loteRps = GeraLote(nfse);

            // File name is keyed by note number and company, for example note 120 of company 7
            // gives nfse_lote_120_7.xml. Resending the same note overwrites that file because of
            // FileMode.Create.
            string nomeXML = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string caminho = path_Arquivos.NFSe_Lote + "\\" + nomeXML;

            var serializer = new XmlSerializer(typeof(Serializacao.servico_nfse.EnviarLoteRpsEnvio));
            Stream fs = new FileStream(caminho, FileMode.Create);
            StreamWriter writer = new StreamWriter(fs, Encoding.UTF8);
            // The serializer writes straight to the FileStream with its own encoding and emits an
            // XML declaration ahead of the root element.
            serializer.Serialize(fs, loteRps);
            fs.Close();

            if (System.IO.File.Exists(caminho))
            {
                System.Xml.XmlDocument xmlSerializacao = new System.Xml.XmlDocument();
                xmlSerializacao.PreserveWhitespace = false;
                // Reloaded with PreserveWhitespace off, so the document holds only the declaration
                // and the root element at the top level.
                xmlSerializacao.Load(caminho);

                // ChildNodes[1] is the root element, because node 0 is the declaration. Character
                // replacement runs over the root's children before signing, since any change after
                // signing would invalidate the digests.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlSerializacao.ChildNodes[1].ChildNodes);

                // Elements to sign. Each is located through its Id attribute, which
                // Gerar_tcLoteRps and Gerar_Lista_tcRps set to "L<lote>" and "R<rps>".
                List<string> sourceElementsToDigest = new List<string>
                {
                    "InfRps",
                    "LoteRps"
                };

                //
                // Assina o XML
                //
                var assinarNfse = new AssinarNFSe(certificado, Jalritor.NFS_e.UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);
                // Signing returns a new document, and that document replaces the unsigned one for
                // both saving and sending.
                xmlSerializacao = assinarNfse.Assinar(xmlSerializacao, sourceElementsToDigest, "Id");

                // Overwrites the unsigned file so the copy on disk matches exactly what is
                // transmitted.
                xmlSerializacao.Save(caminho);

                //
                // Envia o XML
                //
                var objTransmissao = new Transmissao(_servicoNfse, certificado);
                // The raw reply string goes unchanged into ProcessaRetorno, which does all the
                // parsing.
                string retorno = objTransmissao.EnviarLoteRpsEnvio(xmlSerializacao);

                //
                // Processa o Retorno do XML
                //
                ProcessaRetorno(retorno, nfse, certificado);

                //
                // Verificando se a nota precisa ser consultada novamente.
                //
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    // Runs even after the E10/E010 branch of ProcessaRetorno if that branch's RPS
                    // query left the verification code empty; in that case a second query by batch
                    // status follows.
                    var consultaNFSe = new ConsultaNFSe();
                    consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Processa retorno do Envio do XML
        /// </summary>
        /// <param name="xmlRetorno">Retorno</param>
        /// <param name="nfse">NFSe</param>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado)
        {
            // Reply text is cleaned before LoadXml so that characters the parser would reject do
            // not abort processing.
            xmlRetorno = Jalritor.NFS_e.UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var xmldoc = new XmlDocument();
            xmldoc.LoadXml(xmlRetorno);

            // Protocol and reception date are optional in the reply and are copied only when
            // present. The date uses Convert.ToDateTime with the current culture.
            if (xmldoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmldoc.GetElementsByTagName("Protocolo")[0].InnerText;

            if (xmldoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmldoc.GetElementsByTagName("DataRecebimento")[0].InnerText);


            // Success is assumed first; finding any Codigo element below downgrades it.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

            //
            // Procura por erros no XML
            //
            if (xmldoc.GetElementsByTagName("Codigo").Count > 0)
            {
                // Any error element makes the note Inconformidade, unless one of the last-code
                // checks below overrides it.
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                string codigo = string.Empty;
                string mensagem = string.Empty;
                string correcao = string.Empty;

                //
                // Percorre os erros
                //
                var contadorErros = xmldoc.GetElementsByTagName("Codigo").Count;
                // Codigo and Mensagem are paired by position. SituacaoInfo is appended to, not
                // reset, so text already on the note stays in front of the first error.
                for (int i = 0; i < contadorErros; i++)
                {
                    // codigo keeps the value from the final iteration, so the E92 and E10 checks
                    // below look only at the last error returned.
                    codigo = xmldoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmldoc.GetElementsByTagName("Mensagem")[i].InnerText;

                    correcao = string.Empty;

                    //
                    // Se houver correção, macnaro do XML
                    //
                    if (xmldoc.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmldoc.GetElementsByTagName("Correcao")[i].InnerText;

                    //
                    // Adiciona erros registrados
                    //
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    // With two errors, for example, SituacaoInfo gets two lines like "Erro:X |
                    // Mensagem:Y | Correção:" separated by NewLine.
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigo, mensagem, correcao);
                }

                //
                // Se chegar em uma inconformidade com o código E92 - a nota fica aguardando o processamento
                //
                if (codigo.Equals("E92"))
                {
                    // Replaces the accumulated error text entirely, so the messages from the loop
                    // are lost for this code.
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //
                // Caso o RPS já tenha sido recebido, consulta a nota
                //
                if (codigo.Equals("E10") || codigo.Equals("E010"))
                {
                    //use o metodo de consulta para ver se a nota está disponivel ou não
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    // Reset to success before the RPS query so the query starts from a non-error
                    // state. The query then fills the note from the service.
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    var consultaNFSe = new ConsultaNFSe();
                    // Queries by RPS identification rather than by batch protocol.
                    consultaNFSe.Consultar(nfse, certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);

                }
            }
        }


        /// <summary>
        /// Gera o lote de envio da NFSe. Este lote servirá para tanto para enviar uma nota como várias notas
        /// </summary>
        /// <param name="nfse">Nota Fiscal de Serviços</param>
        /// <returns></returns>
        private Serializacao.servico_nfse.EnviarLoteRpsEnvio GeraLote(CAD_NFSe nfse)
        {
            //
            // Gera Reps
            //
            var enviarLoteRps = new Serializacao.servico_nfse.EnviarLoteRpsEnvio();

            //
            // Gera TcLoteRps
            //
            var tcLoteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);

            //
            // Gera - tcRps 
            //
            var tcInfRps = Gerar_Lista_tcRps(tcLoteRps, nfse);

            // Service, provider and taker nodes all hang off the single InfRps returned above;
            // order among these three calls does not matter.
            Gerar_Servico(tcInfRps, nfse);

            Gerar_Prestador(tcInfRps, nfse);

            Gerar_Tomador(tcInfRps, nfse);

            return enviarLoteRps;
        }


        /// <summary>
        /// Gerar informações do tipo tcLoteRps
        /// </summary>
        /// <param name="nfse">NFSe</param>
        /// <returns></returns>
        private Serializacao.servico_nfse.tcLoteRps Gerar_tcLoteRps(Serializacao.servico_nfse.EnviarLoteRpsEnvio enviarLoteRps, Entidade.CAD_NFSe nfse)
        {
            // Creates and attaches the batch node; the caller reuses the returned reference
            // instead of re-reading enviarLoteRps.
            enviarLoteRps.LoteRps = new Serializacao.servico_nfse.tcLoteRps();

            //
            // Gera NumeroLote
            //                  
            var numeroLote = nfse.NumeroLote;
            // Layout version string written into the batch element.
            enviarLoteRps.LoteRps.versao = "1.00";

            // Writes the batch number back onto the note as text.
            nfse.NumeroLote = numeroLote.ToString();

            // Batch number 15 gives Id "L15", which is the value the signer looks up for LoteRps.
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", numeroLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = numeroLote.ToString();
            enviarLoteRps.LoteRps.Cnpj = nfse.Emi_CPF_CNPJ;
            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // Fixed at one, matching the one-element ListaRps built in Gerar_Lista_tcRps.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        /// <summary>
        /// Gera lista de RPS
        /// </summary>
        /// <param name="nfse"></param>
        /// <param name="loteRps"></param>
        /// <returns></returns>
        private Serializacao.servico_nfse.tcInfRps Gerar_Lista_tcRps(Serializacao.servico_nfse.tcLoteRps loteRps, Entidade.CAD_NFSe nfse)
        {
            // The RPS number converted to int is reused for the Id, the IdentificacaoRps number
            // and the value written back to the note.
            int numeroNotaFiscalservico = Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS);

            //
            // Relação de RPS
            //
            loteRps.ListaRps = new Serializacao.servico_nfse.tcRps[1];

            // The array holds one element, so only one RPS per batch is ever sent.
            loteRps.ListaRps[0] = new Serializacao.servico_nfse.tcRps();

            //    
            // Identificação NFSe
            //
            var InfRps = loteRps.ListaRps[0].InfRps = new Serializacao.servico_nfse.tcInfRps();
            // RPS number 42 gives Id "R42", the value used to sign InfRps.
            InfRps.Id = string.Format("R{0}", numeroNotaFiscalservico.ToString());


            string serieRps = nfse.SerieRPS;
            var tipoRps = 1;
            // Falls back to type 1 when TipoRPS does not parse. Convert.ToSByte throws
            // OverflowException outside -128..127.
            tipoRps = int.TryParse(nfse.TipoRPS.ToString(), out tipoRps) ? tipoRps : 1;
            InfRps.IdentificacaoRps = new Serializacao.servico_nfse.tcIdentificacaoRps { Numero = numeroNotaFiscalservico.ToString(), Serie = serieRps, Tipo = System.Convert.ToSByte(tipoRps) };

            //    
            // Numero interno da NFSe (Entidade)
            //            
            nfse.NumeroRPS = numeroNotaFiscalservico.ToString();

            // Emission date is the local clock at send time, not a date stored on the note.
            InfRps.DataEmissao = System.DateTime.Now;

            // Null or empty nature of operation stops the send with NFSeCustomException before
            // anything is written to disk.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");


            var naturezaOperacao = 1;
            // Non-numeric text falls back to 1, while null or empty was already rejected above.
            naturezaOperacao = int.TryParse(nfse.Emi_NaturezaOperacao, out naturezaOperacao) ? naturezaOperacao : 1;
            InfRps.NaturezaOperacao = System.Convert.ToSByte(naturezaOperacao);


            // The value is always set, but Specified is true only for a positive regime. So 0 or a
            // non-positive conversion leaves the element out of the XML.
            InfRps.RegimeEspecialTributacao = System.Convert.ToSByte(Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));

            if (Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                InfRps.RegimeEspecialTributacaoSpecified = true;



            var optanteSimplesNacional = 2;
            // Defaults to 2 when the flag does not parse.
            optanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimplesNacional) ? optanteSimplesNacional : 2;
            InfRps.OptanteSimplesNacional = System.Convert.ToSByte(optanteSimplesNacional);
            // Cultural incentive is always 2 and status always 1, whatever the note holds.
            InfRps.IncentivadorCultural = System.Convert.ToSByte(2);
            InfRps.Status = System.Convert.ToSByte(1);


            return InfRps;
        }


        /// <summary>
        /// metodo responsavel por montar o tipo servico
        /// </summary>
        /// <param name="nfse">NFSe</param>
        /// <returns>objeto servico</returns>
        private Serializacao.servico_nfse.tcDadosServico Gerar_Servico(Serializacao.servico_nfse.tcInfRps infRps, Entidade.CAD_NFSe nfse)
        {
            var Servico = infRps.Servico = new Serializacao.servico_nfse.tcDadosServico();
            var valores = Servico.Valores = new Serializacao.servico_nfse.tcValores();
            // Optional amounts follow XmlSerializer's Specified pattern: each is emitted only when
            // greater than zero. ValorIss, BaseCalculo, Aliquota and ValorLiquidoNfse are always
            // emitted.
            valores.ValorServicos = (decimal)nfse.Valor_Total_Servicos;
            valores.ValorDeducoes = (decimal)nfse.Outras_Deducoes;
            valores.ValorDeducoesSpecified = nfse.Outras_Deducoes > 0;

            valores.ValorPis = (decimal)nfse.PIS;
            valores.ValorPisSpecified = nfse.PIS > 0;

            valores.ValorCofins = (decimal)nfse.Cofins;
            valores.ValorCofinsSpecified = nfse.Cofins > 0;
            valores.ValorInss = (decimal)nfse.INSS;
            valores.ValorInssSpecified = nfse.INSS > 0;
            valores.ValorIr = (decimal)nfse.IRRF;
            valores.ValorIrSpecified = nfse.IRRF > 0;
            valores.ValorCsll = (decimal)nfse.CSLL;
            valores.ValorCsllSpecified = nfse.CSLL > 0;
            // ISS retained flag is 1 when any retained ISS is positive, otherwise 2. For example
            // ISSQN_Retido 12.50 gives IssRetido 1 and also emits ValorIssRetido.
            valores.IssRetido = nfse.ISSQN_Retido > 0 ? System.Convert.ToSByte(1) : System.Convert.ToSByte(2);
            valores.ValorIss = (decimal)nfse.ISSQN;
            valores.ValorIssSpecified = true;
            valores.ValorIssRetido = (decimal)nfse.ISSQN_Retido;
            valores.ValorIssRetidoSpecified = nfse.ISSQN_Retido > 0;
            valores.OutrasRetencoes = (decimal)nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0;
            valores.BaseCalculo = (decimal)nfse.Base_Calculo;
            valores.BaseCalculoSpecified = true;
            // A zero or negative rate is sent as 0.
            valores.Aliquota = nfse.AliquotaISS > 0 ? (decimal)nfse.AliquotaISS : 0;
            valores.AliquotaSpecified = true;
            valores.ValorLiquidoNfse = (decimal)nfse.Valor_Total_Liquido;
            valores.ValorLiquidoNfseSpecified = true;
            valores.DescontoIncondicionado = (decimal)nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = valores.DescontoIncondicionado > 0;
            // Conditional discount is fixed at zero, so its Specified flag is always false and the
            // element never appears.
            valores.DescontoCondicionado = 0m;
            valores.DescontoCondicionadoSpecified = valores.DescontoCondicionado > 0;
            Servico.ItemListaServico = nfse.Cod_Servico;

            int cnae = 0;
            // CNAE is sent only when it parses as a positive integer. Text such as "62.01-5" fails
            // TryParse and is omitted.
            if (int.TryParse(nfse.Emi_CNAE, out cnae))
            {
                if (cnae > 0)
                {
                    Servico.CodigoCnae = cnae;
                    Servico.CodigoCnaeSpecified = true;
                }
            }


            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {


                // Left unset when empty, so the element is omitted.
                Servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }

            //
            // Verificando quem é o responsável pelo pagamento do ISS (prestador x tomador)
            //
            Servico.CodigoMunicipio = nfse.IncidenciaISSQN.ToUpper() == "D" ?
                                    nfse.Emi_Cod_MunicipioIBGE :
                                    nfse.CodCidadeIBGEIncidenciaISSQN;


            // Description text comes from MontarDescricaoProdutosHelper, called with false as its
            // second argument.
            Servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            return Servico;
        }


        private Serializacao.servico_nfse.tcIdentificacaoPrestador Gerar_Prestador(Serializacao.servico_nfse.tcInfRps infRps, Entidade.CAD_NFSe nfse)
        {
            var Prestador = infRps.Prestador = new Serializacao.servico_nfse.tcIdentificacaoPrestador();
            Prestador.Cnpj = nfse.Emi_CPF_CNPJ;

            string inscricaoMunicipal = "0";
            // A null, empty or blank municipal registration becomes "0" in the provider block. The
            // batch header uses the raw value instead.
            inscricaoMunicipal = !string.IsNullOrWhiteSpace(nfse.Emi_Inscricao_Municipal) ? nfse.Emi_Inscricao_Municipal : inscricaoMunicipal;

            Prestador.InscricaoMunicipal = inscricaoMunicipal;

            return Prestador;
        }


        private Serializacao.servico_nfse.tcDadosTomador Gerar_Tomador(Serializacao.servico_nfse.tcInfRps infRps, Entidade.CAD_NFSe nfse)
        {
            var Tomador = infRps.Tomador = new Serializacao.servico_nfse.tcDadosTomador();

            // The taker identification block is present only when a CPF/CNPJ exists.
            if (!string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
            {
                Tomador.IdentificacaoTomador = new Serializacao.servico_nfse.tcIdentificacaoTomador
                {
                    CpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj
                    {
                        ItemElementName = (nfse.Cli_CPF_CNPJ.Count() > 11 ? Serializacao.servico_nfse.ItemChoiceType.Cnpj : Serializacao.servico_nfse.ItemChoiceType.Cpf),
                        Item = nfse.Cli_CPF_CNPJ
                    }
                };
            }

            Tomador.RazaoSocial = nfse.Cli_RazaoSocial;

            var endereco = Tomador.Endereco = new Serializacao.servico_nfse.tcEndereco();
            endereco.Endereco = nfse.Cli_Logradouro;

            //
            // Se Numero for vazio->1
            //
            if (!string.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";


            if (!string.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;

            endereco.Bairro = nfse.Cli_Bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            // Municipality code is always marked as present, even if the note's value is empty or
            // zero.
            endereco.CodigoMunicipioSpecified = true;
            endereco.Uf = nfse.Cli_Estado;

            string cep = nfse.Cli_CEP;
            int cepInt = 0;
            // CEP is sent only when it parses as int. "30130010" becomes 30130010, while
            // "30130-010" fails and leaves the CEP out.
            if (int.TryParse(cep, out cepInt))
            {
                endereco.Cep = cepInt;
                endereco.CepSpecified = true;
            }


            Serializacao.servico_nfse.tcContato contato = new Serializacao.servico_nfse.tcContato();


            //
            // Contato   
            //
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", string.Empty).Replace("_", string.Empty).Replace(" ", string.Empty);

            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                // Only the first address of a semicolon-separated list is sent, so "a@x;b@y"
                // becomes "a@x".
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
            // The contact node is attached even when neither phone nor e-mail was set.
            Tomador.Contato = contato;


            return Tomador;
        }
    }
}
