/*
 * Turns one CAD_NFSe record into a synchronous NFS-e lote that holds a single RPS, writes it to a
 * file, reloads it, replaces HTML characters, signs the LoteRps element, saves it again and sends
 * it through Transmissao. The service's answer is then parsed back into the same record: protocol,
 * receipt date, Situacao and a text of the returned messages, and a ConsultaNFSe lookup runs when
 * the answer reports an already processed lote, carries a generated note, or leaves no
 * verification code. The record is the shared state throughout: lote building rewrites its
 * NumeroLote and NumeroRPS, and the outcome is reported only through its fields. GeraLote must
 * create the LoteRps before the RPS, service, provider and customer parts are hung beneath it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Serialization;
using Jalritor.NFS_e;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Isse_2_01.Serializacao.servico_nfse;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.Isse_2_01
{
    class TransmitirNFSe : Transmitir
    {
        #region NFSe Isse 2.01
        internal TransmitirNFSe(Entidade.SIS_ServicoNFSe servicoNfse)
           : base(servicoNfse)
        {
            
        }

        /// <summary>
        /// Returns nothing; the caller reads the outcome from nfse. Exceptions from file access,
        /// signing, the network call or XML parsing reach the caller.
        /// </summary>
        internal override void Transmitir_NFSe(Entidade.CAD_NFSe nfse,
            X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            var recepcaoLoteRps = GeraLote(nfse);

            // The name uses NumeroNota and CodEmpresas, for example note 15 of company 3 gives
            // nfse_lote_15_3.xml; FileMode.Create then overwrites any earlier file for the same
            // note.
            var nomeArquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);               
            var caminhoArquivo = path_Arquivos.NFSe_Lote + "\\" + nomeArquivo;

            XmlSerializer serializer = new XmlSerializer(typeof(EnviarLoteRpsSincronoEnvio));
            Stream fs = new FileStream(caminhoArquivo, FileMode.Create);
            StreamWriter ms = new StreamWriter(fs, Encoding.UTF8);

            serializer.Serialize(fs, recepcaoLoteRps);
            fs.Close();

            
            ////Load e substitui Entidades HTML
            if (File.Exists(caminhoArquivo))
            {
                XmlDocument xmlDoc = new XmlDocument();
                // Whitespace-only nodes are dropped on load, so the document that is signed, saved
                // and sent carries no indentation.
                xmlDoc.PreserveWhitespace = false;

                xmlDoc.Load(caminhoArquivo);
                // ChildNodes[1] is the node after the XML declaration written by the serializer,
                // i.e. the root element; the substitution happens before signing so that the
                // signature covers the final text.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                // The signer locates LoteRps through its "Id" attribute, which Gerar_tcLoteRps
                // fills as "L" plus the lote number.
                List<string> lstStrTags = new List<string> { "LoteRps" }; ;

                var assinatura = new AssinarNFSe(certificado, UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps, null);
                xmlDoc = assinatura.Assinar(xmlDoc, lstStrTags, "Id");

                ////Salva o arquivo original com a alteração de entidades HTML
                xmlDoc.Save(caminhoArquivo);

                var transmissao = new Transmissao(_servicoNfse, certificado);
                var retorno = transmissao.EnviarLoteRpsEnvio(xmlDoc);

                // ProcessaRetorno sets Situacao and may already run a query by RPS.
                ProcessaRetorno(retorno, nfse, certificado);

                // When processing did not end in Inconformidade and no verification code has been
                // filled in, a query by lote follows.
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade
                    && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    var consulta = new ConsultaNFSe();
                    consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
                 }
            }
        }


        /// <summary>
        /// Reads the synchronous response into nfse: Situacao starts as success, becomes
        /// Inconformidade when any Codigo element exists, and can be reset by the E10/E010 and E92
        /// rules.
        /// </summary>
        void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado) {
            // Cleaning runs first because LoadXml throws on characters it cannot parse.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // GetElementsByTagName searches the whole document by name, so the first Protocolo
            // anywhere is taken.
            if (xmlDoc.GetElementsByTagName("Protocolo").Count > 0)
                nfse.NumeroProtocolo = xmlDoc.GetElementsByTagName("Protocolo")[0].InnerText;

            // Convert.ToDateTime parses with the current culture.
            if (xmlDoc.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xmlDoc.GetElementsByTagName("DataRecebimento")[0].InnerText);            
            
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            


            #region Verifica se existe na lista de resposta algum erro retornado
            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;

                var erro = "";
                var mensagem = "";
                var correcao = "";

                // Codigo and Mensagem are paired by position; Correcao is taken only when at least
                // i+1 Correcao elements exist, otherwise it stays empty.
                for (int total = xmlDoc.GetElementsByTagName("Codigo").Count, i = 0; i < total; i++)
                {
                    erro = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    mensagem = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    correcao = "";
                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;
                    
                    // Messages are appended to whatever SituacaoInfo already held, separated by
                    // new lines.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", erro, mensagem, correcao);

                    // Replaces the accumulated text and marks success, then queries by RPS;
                    // messages in later iterations are still appended after this text.
                    if (erro.Equals("E10")
                        || erro.Equals("E010"))//Lote já processado
                    {
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        var consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }
                }

                // erro holds only the last Codigo after the loop, so E92 counts only when it is
                // the final message; codes E92 then E5 leave the note in Inconformidade.
                if (erro.Equals("E92")) //Recebido RPS sem processar, aguardando retorno da prefeitura.
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }
            }
            #endregion


            #region Verifica se existe nota gerada na lista de resposta
            // A generated note triggers a query by RPS, which can run a second time after the
            // E10/E010 query.
            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                var consulta = new ConsultaNFSe();
                consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
            #endregion
            
        }

        /// <summary>
        /// Order matters: the lote must exist before the RPS, and the RPS before the service,
        /// provider and customer parts attached to it.
        /// </summary>
        private EnviarLoteRpsSincronoEnvio GeraLote(CAD_NFSe nfse)
        {
            var enviarLoteRpsProp = new EnviarLoteRpsSincronoEnvio();
            var loteRps = Gerar_tcLoteRps(enviarLoteRpsProp, nfse);

            var infRps = Gerar_Lista_tcRps(loteRps, nfse);
            Gerar_Servico(infRps, nfse);
            Gerar_Prestador(infRps, nfse);
            Gerar_Tomador(infRps, nfse);

            return enviarLoteRpsProp;
        }


        #region Métodos Privados
        tcLoteRps Gerar_tcLoteRps(EnviarLoteRpsSincronoEnvio enviarLoteRps, CAD_NFSe nfse) {
            //LoteRps -> 1
            enviarLoteRps.LoteRps = new tcLoteRps();

            // Keeps the first two characters and everything from index 8; "AB12345678901" becomes
            // "AB78901". A value shorter than 8 characters throws, and because the result is
            // written back, a second call on the same record shortens it again.
            string nLote = nfse.NumeroLote.Substring(0, 2) + nfse.NumeroLote.Substring(8);
            nfse.NumeroLote = nLote.ToString();
            
            enviarLoteRps.LoteRps.Id = string.Format("L{0}", nLote.ToString());
            enviarLoteRps.LoteRps.NumeroLote = nLote.ToString();
            enviarLoteRps.LoteRps.versao = "2.01";

            var cpfCnpjProp = new tcCpfCnpj();
            // The issuer is always tagged as Cnpj, whatever the length of the document number.
            cpfCnpjProp.Item = nfse.Emi_CPF_CNPJ;
            cpfCnpjProp.ItemElementName = ItemChoiceType.Cnpj;

            enviarLoteRps.LoteRps.CpfCnpj = cpfCnpjProp;

            enviarLoteRps.LoteRps.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            enviarLoteRps.LoteRps.QuantidadeRps = 1; //Enviados com lote com apenas 1 RPS

            return enviarLoteRps.LoteRps;
        }

        tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(tcLoteRps loteRps, CAD_NFSe nfse) {
            // The numeric value drops leading zeros, so "00012" becomes 12; NumeroRPS is later
            // rewritten in that unpadded form.
            var rps = Convert.ToInt32(Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS));
            //ListaRPS
            loteRps.ListaRps = new tcDeclaracaoPrestacaoServico[1];
            tcDeclaracaoPrestacaoServico[] lstRps = loteRps.ListaRps;

            var nRps = new tcDeclaracaoPrestacaoServico();
            lstRps[0] = nRps;

            nRps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            tcInfDeclaracaoPrestacaoServico infRps = nRps.InfDeclaracaoPrestacaoServico;
            infRps.Id = string.Format("R{0}", rps.ToString()); //deve ser preenchido sem zeros a esquerda. Ex: Rps - 00001 | Id = R1

            #region Identificacao do RPS
            infRps.Rps = new tcInfRps();
            var rpsInf = infRps.Rps;
            var serieRPS = nfse.SerieRPS;

            int tipo = 1;
            // Any TipoRPS text that is not an integer falls back to 1; Convert.ToSByte throws for
            // values outside -128..127.
            tipo = int.TryParse(nfse.TipoRPS.ToString(), out tipo) ? tipo : 1;
            rpsInf.IdentificacaoRps = new tcIdentificacaoRps
            {
                Numero = rps.ToString(),
                Serie = serieRPS,
                Tipo = Convert.ToSByte(tipo)
            };

            nfse.NumeroRPS = rps.ToString();

            // Local current time; Competencia below reuses the same value.
            rpsInf.DataEmissao = DateTime.Now;                       
            #endregion

            infRps.RegimeEspecialTributacao = Convert.ToSByte(Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao));
            // The value is always assigned, but the XmlSerializer Specified flag makes the element
            // appear only for values above zero.
            if(Evvavex.Util.ConversorHelper.Int(nfse.Emi_RegimeEspecialTributacao) > 0)
                infRps.RegimeEspecialTributacaoSpecified = true;

            int optanteSimplesNacional = 2; //2 – Não
            // Non-numeric values fall back to 2.
            optanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out optanteSimplesNacional) ? optanteSimplesNacional : 2;
            infRps.OptanteSimplesNacional = Convert.ToSByte(optanteSimplesNacional);
            infRps.IncentivoFiscal = Convert.ToSByte(nfse.Emi_IncentivoFiscal);

            infRps.Competencia = rpsInf.DataEmissao;

            rpsInf.Status = 1; //RPS gerado pelo usuário

            return infRps;
        }

        tcDadosServico Gerar_Servico(tcInfDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse) {

            infRps.Servico = new tcDadosServico();
            var servico = infRps.Servico;

            #region Valores e Impostos
            servico.Valores = new tcValoresDeclaracaoServico();
            var valores = servico.Valores;


            // Formatting with "0.00" and parsing back rounds to two decimals in the current
            // culture, e.g. 123.456 becomes 123.46.
            valores.ValorServicos = decimal.Parse(string.Format("{0:0.00}", nfse.Valor_Total_Servicos));

            valores.ValorDeducoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Deducoes));
            // Each Specified flag omits its element when the amount is zero.
            valores.ValorDeducoesSpecified = (nfse.Outras_Deducoes > 0);

            valores.ValorPis = decimal.Parse(string.Format("{0:0.00}", nfse.PIS));
            valores.ValorPisSpecified = (nfse.PIS > 0);

            valores.ValorCofins = decimal.Parse(string.Format("{0:0.00}", nfse.Cofins));
            valores.ValorCofinsSpecified = (nfse.Cofins > 0);

            valores.ValorInss = decimal.Parse(string.Format("{0:0.00}", nfse.INSS));
            valores.ValorInssSpecified = (nfse.INSS > 0);

            valores.ValorIr = decimal.Parse(string.Format("{0:0.00}", nfse.IRRF));
            valores.ValorIrSpecified = (nfse.IRRF > 0);

            valores.ValorCsll = decimal.Parse(string.Format("{0:0.00}", nfse.CSLL));
            valores.ValorCsllSpecified = (nfse.CSLL > 0);

            valores.OutrasRetencoes = decimal.Parse(string.Format("{0:0.00}", nfse.Outras_Retencoes));
            // This test uses the rounded value, so an amount below 0.005 is omitted.
            valores.OutrasRetencoesSpecified = (valores.OutrasRetencoes > 0);

            // "T" (case-insensitive) gives 1, anything else 2; the element is emitted only when
            // ISS is withheld.
            if (nfse.ResponsavelRetencaoISSQN.ToUpper() == "T")
            {
                servico.ResponsavelRetencao = 1;
            }
            else
            {
                servico.ResponsavelRetencao = 2;
            }
            
            servico.ResponsavelRetencaoSpecified = (nfse.ISSQN_Retido > 0);
                                                         
            servico.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;
            // "D" takes the issuer's municipality code; any other value takes
            // CodCidadeIBGEIncidenciaISSQN.
            servico.MunicipioIncidencia = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN;
            servico.MunicipioIncidenciaSpecified = true;
            servico.IssRetido = nfse.ISSQN_Retido > 0 ? Convert.ToSByte(1) : Convert.ToSByte(2); //1=Retido | 2=Não Retido


            // ISS value and rate are always emitted, even when zero.
            valores.ValorIss = decimal.Parse(string.Format("{0:0.00}", nfse.ISSQN));
            valores.Aliquota = decimal.Parse(string.Format("{0:0.00}", nfse.AliquotaISS));
            valores.ValorIssSpecified = true;
            valores.AliquotaSpecified = true;

            valores.DescontoIncondicionado = decimal.Parse(string.Format("{0:0.00}", nfse.Desconto_Incondicional));
            valores.DescontoIncondicionadoSpecified = (valores.DescontoIncondicionado > 0);

            // Always zero, so this element is never emitted.
            valores.DescontoCondicionado = decimal.Parse(string.Format("{0:0.00}", 0));
            valores.DescontoCondicionadoSpecified = (valores.DescontoCondicionado > 0);

            

            #endregion

            // Codes containing a dot are rejected before any transmission.
            if (nfse.Cod_Servico.Contains("."))
                throw new NFSeCustomException("Lista de Serv.LC 116/03 no formato inválido. Exemplo: 0000");

            servico.ItemListaServico = nfse.Cod_Servico;

            var codCnae = 0;
            // CNAE is emitted only when it parses to a positive number.
            if (Int32.TryParse(nfse.Emi_CNAE, out codCnae))
            {
                if (codCnae > 0)
                {
                    servico.CodigoCnae = codCnae;
                    servico.CodigoCnaeSpecified = true;
                }
            }
            
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {                
                servico.CodigoTributacaoMunicipio = nfse.Cod_TributacaoMunicipio;
            }
            servico.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // The nature of operation is required; after that check, a non-numeric value becomes
            // ExigibilidadeISS 1.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao))
                throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            int exigibilidadeISS = 1; //1 - Exigível
            exigibilidadeISS = int.TryParse(nfse.Emi_NaturezaOperacao, out exigibilidadeISS) ? exigibilidadeISS : 1;
            servico.ExigibilidadeISS = Convert.ToSByte(exigibilidadeISS);
            
            return servico;
        }

        /// <summary>
        /// The provider reuses the issuer's CNPJ and municipal registration from the lote header.
        /// </summary>
        tcIdentificacaoPrestador Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse) {

            //Prestador dentro da criação do RPS
            infRps.Prestador = new tcIdentificacaoPrestador();
            var prestador = infRps.Prestador;

            var cpfCnpjProp = new tcCpfCnpj();
            cpfCnpjProp.Item = nfse.Emi_CPF_CNPJ;            
            cpfCnpjProp.ItemElementName = ItemChoiceType.Cnpj;
            prestador.CpfCnpj = cpfCnpjProp;

            prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            
            return prestador;
        }

        tcDadosTomador Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse) {
            
            //Tomador dentro da criação do RPS
            infRps.Tomador = new tcDadosTomador();
            var tomador = infRps.Tomador;

            // Without a document the identification block is omitted. More than 11 characters
            // means Cnpj; punctuation counts, so a formatted CPF such as "123.456.789-09" (14
            // characters) is tagged Cnpj.
            if (!String.IsNullOrEmpty(nfse.Cli_CPF_CNPJ))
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

            tomador.Endereco = new tcEndereco();
            var endereco = tomador.Endereco;
            endereco.Endereco = nfse.Cli_Logradouro;
            //Se o numero do endereço do tomador estiver vazio passo 1.
            if (!String.IsNullOrEmpty(nfse.Cli_Numero))
                endereco.Numero = nfse.Cli_Numero;
            else
                endereco.Numero = "1";
            if(!String.IsNullOrEmpty(nfse.Cli_Complemento))
                endereco.Complemento = nfse.Cli_Complemento;
            endereco.Bairro = nfse.Cli_Bairro;
            endereco.CodigoMunicipio = nfse.Cli_Cod_Municipio;
            endereco.CodigoMunicipioSpecified = true;
            endereco.Uf = nfse.Cli_Estado;
            endereco.Cep = nfse.Cli_CEP;

            tcContato contato = new tcContato();
            // Parentheses, hyphens and underscores are removed, but spaces stay: "(11) 9999-0000"
            // becomes "11 99990000".
            if (!String.IsNullOrEmpty(nfse.Cli_Telefone))
                contato.Telefone = nfse.Cli_Telefone.Replace("(", String.Empty).Replace(")", String.Empty).Replace("-", String.Empty).Replace("_", String.Empty);
            if (!String.IsNullOrEmpty(nfse.Cli_email))
            {
                // Only the first address of a semicolon-separated list is sent.
                if (nfse.Cli_email.Contains(";"))
                {
                    string[] emailSplit = nfse.Cli_email.Split(';');
                    contato.Email = emailSplit[0];                    
                }
                else
                {
                    contato.Email =  nfse.Cli_email;
                }
            }
            // The contact block is attached even when neither phone nor e-mail was set.
            tomador.Contato = contato;

            return tomador;
        }
        #endregion

        #endregion
    }
}
