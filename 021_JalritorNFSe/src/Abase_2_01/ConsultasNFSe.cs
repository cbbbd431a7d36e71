/*
 * Queries the municipal NFS-e web service about an invoice already sent, either by batch protocol
 * or by RPS number, and writes the answer back onto the CAD_NFSe record. Each entry point builds a
 * request object from the record and serializes it to a temporary XML file in the NFSe_Consulta
 * folder. It then reloads and cleans that file, hands the document to Transmissao, passes the
 * reply string to a private parser, and deletes the file. The batch parser can call
 * ConsultaNFSe.Consultar with the by-RPS service type, so one batch query may lead to a second
 * service request. Consultar_SituacaoLote reuses the batch path unchanged.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Abase_2_01.Serializacao.servico_nfse;
using Evvavex.Util;

namespace Jalritor.NFS_e.Abase_2_01
{
    /// <summary>
    /// Version-specific subclass of Consultas; _servicoNfse is inherited from the base class and
    /// carries the service URLs that Transmissao reads.
    /// </summary>
    class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        { 
        }

        /// <summary>
        /// Sends a batch-status query keyed by the stored protocol number. The file must be closed
        /// before it is reloaded, and the cleaned document is saved back so the file matches what
        /// is sent. If the file does not exist after writing, nothing is sent and the record is
        /// left unchanged.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ConsultarLoteRpsEnvio loteRPS = Gera_LoteRPS(nfse);

            // Example: NumeroNota 15 and CodEmpresas 3 give "consulta_lote_rps15_3.xml";
            // FileMode.Create below overwrites any earlier file with that name.
            var fileName_SerializaXML = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var xmlFilePath = path_Arquivos.NFSe_Consulta + "\\" + fileName_SerializaXML;

            // Cria a instância da classe XmlSerializer informando o tipo do objeto que será serializado.
            XmlSerializer xmlSerializer = new XmlSerializer(typeof(ConsultarLoteRpsEnvio));

            Stream fileStream = new FileStream(xmlFilePath, FileMode.Create);
            StreamWriter xmlStreamWriter = new StreamWriter(fileStream, System.Text.Encoding.UTF8);
            // Serializes straight into the file stream; XmlSerializer writes an XML declaration
            // first, so the reloaded document's ChildNodes[1] is the root element.
            xmlSerializer.Serialize(fileStream, loteRPS);
            fileStream.Close();

            if (File.Exists(xmlFilePath))
            {
                XmlDocument xmlDocument = new XmlDocument();
                xmlDocument.PreserveWhitespace = false;
                xmlDocument.Load(xmlFilePath);

                // Index 0 is the XML declaration, so the root element's children are what go to
                // TextoHelper.SubstituiCaracteresHTML before saving.
                TextoHelper.SubstituiCaracteresHTML(xmlDocument.ChildNodes[1].ChildNodes);
                xmlDocument.Save(xmlFilePath);

                var transmissao = new Transmissao(_servicoNfse, certificado);
                var resultConsultaXLM = transmissao.ConsultarLoteRPSEnvio(xmlDocument);

                // Parsing may itself start a follow-up by-RPS lookup, which is why the certificate
                // is passed along.
                ProcessaRetorno_SituacaoLote(resultConsultaXLM, nfse, certificado, path_Arquivos);

                // Reached only after transmission and parsing return; if either throws, the
                // request file stays in NFSe_Consulta.
                File.Delete(xmlFilePath);
            }
        }

        /// <summary>
        /// Reads the reply in three independent passes: the Situacao code, the Codigo error list,
        /// then the monetary totals. The error pass appends to the text set by the status pass, and
        /// two error codes then overwrite it entirely.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // Cleans the raw string before LoadXml, which throws on malformed XML.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            //Código de Status (Texto com tamanho mínimo e máximo de 1 e 1 respectivamente)
            //    1 – Não Recebido
            //    2 – Não Processado
            //    3 – Processado com Erro
            //    4 – Processado com Sucesso

            if (xmlDoc.GetElementsByTagName("Situacao").Count > 0)
            {
                // Only the first Situacao element is read.
                string codSituacao = xmlDoc.GetElementsByTagName("Situacao")[0].InnerText;

                // Any code other than 1 to 5 leaves Situacao and SituacaoInfo as they were.
                switch (codSituacao)
                {
                    case "1":
                        nfse.SituacaoInfo = "1 - Não Recebido";
                        nfse.Situacao = TipoSituacaoNFSe.Nao_Recebido;
                        break;

                    case "2":
                        nfse.SituacaoInfo = "2 – Não Processado";
                        nfse.Situacao = TipoSituacaoNFSe.Nao_Processado;
                        break;

                    case "3":
                        nfse.SituacaoInfo = "3 – Processado com Erro";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                        break;

                    // Codes 4 and 5 both fetch the invoice itself through ConsultaNFSe, using the
                    // by-RPS service type.
                    case "4":
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        var consultar = new ConsultaNFSe();
                        consultar.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    // Code 5 keeps its own wording in SituacaoInfo but sets the same Situacao as
                    // code 4.
                    case "5":
                        nfse.SituacaoInfo = "5 – Nfse cancelada;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                        var consultar2 = new ConsultaNFSe();
                        consultar2.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        break;
                    default:
                        break;
                }
            }

            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0)
            {
                string cod = string.Empty;
                string msg = string.Empty;
                string correcao = string.Empty;

                var qtd = xmlDoc.GetElementsByTagName("Codigo").Count;
                // Codigo, Mensagem and Correcao are matched by position. Correcao may be missing
                // for an entry, and then it is empty. Example with two errors: SituacaoInfo gains
                // "Erro:A | Mensagem:B | Correção:" then a newline and the second entry.
                for (int i = 0; i < qtd; i++)
                {
                    cod = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText;
                    msg = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;

                    // Reset on each pass so one entry's correction does not carry into the next.
                    correcao = string.Empty;
                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i)
                        correcao = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;

                    // A newline goes only between entries, so the first entry is appended directly
                    // after any status text from the switch.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", cod, msg, correcao);
                }

                // After the loop, cod holds only the last entry, so these checks look at the last
                // error returned. E92 or E178 discards the whole accumulated text in favour of the
                // waiting message.
                if (cod.Equals("E92") || cod.Equals("E178"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //NFS-e registrada com sucesso anteriormente
                //Aqui é quando o lote ja foi processado com sucesso, mas ao consultar a mesma lote ele retorna que o lote ja foi processado.
                //Nesse caso a NFSe retornada tambem não é gravada, então tem que consultar a nfse para apanhar o conteudo.
                if (cod.Equals("E10") || cod.Equals("E010"))
                {
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    var consultar = new ConsultaNFSe();
                    consultar.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }

            }


            // Each total comes from the first matching element anywhere in the reply and is
            // converted by ConversorHelper; an absent tag leaves the record's earlier value in
            // place.
            if (xmlDoc.GetElementsByTagName("Aliquota").Count > 0)
            {
                nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("Aliquota")[0].InnerText);
            }

            if (xmlDoc.GetElementsByTagName("ValorIss").Count > 0)
            {
                nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorIss")[0].InnerText);
            }

            if (xmlDoc.GetElementsByTagName("BaseCalculo").Count > 0)
            {
                nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
            }

            if (xmlDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
            {
                nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
            }
        }

        /// <summary>
        /// Builds the batch query from provider identification and the protocol number received
        /// when the batch was sent.
        /// </summary>
        private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
        {
            ConsultarLoteRpsEnvio rps = new ConsultarLoteRpsEnvio();
            rps.Prestador = new tcIdentificacaoPrestador();
            // A document longer than 11 characters is tagged Cnpj, otherwise Cpf; a 14-digit value
            // becomes Cnpj and an 11-digit one Cpf.
            rps.Prestador.CpfCnpj = new tcCpfCnpj() { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };

            long inscricaoMunicipal = 0;
            // A non-numeric registration becomes "0", and parsing drops leading zeros, so "00123"
            // is sent as "123".
            inscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricaoMunicipal) ? inscricaoMunicipal : 0;
            rps.Prestador.InscricaoMunicipal = inscricaoMunicipal.ToString();

            rps.Protocolo = nfse.NumeroProtocolo;

            return rps;
        }


        /// <summary>
        /// Same write, clean, send, parse and delete sequence as the batch query. For example,
        /// NumeroNota 15 and CodEmpresas 3 give "consulta_nfse_por_rps_15_3.xml".
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            ConsultarNfseRpsEnvio consulta = Gera_NFSePorRPS(nfse);

            var fileName_SerializaXML = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var xmlFilePath = path_Arquivos.NFSe_Consulta + "\\" + fileName_SerializaXML;

            // Cria a instância da classe XmlSerializer informando o tipo do objeto que será serializado.
            XmlSerializer xmlSerializer = new XmlSerializer(typeof(ConsultarNfseRpsEnvio));

            Stream fileStream = new FileStream(xmlFilePath, FileMode.Create);
            StreamWriter xmlStreamWriter = new StreamWriter(fileStream, System.Text.Encoding.UTF8);
            xmlSerializer.Serialize(fileStream, consulta);
            fileStream.Close();

            if (File.Exists(xmlFilePath))
            {
                XmlDocument xmlDocument = new XmlDocument();
                xmlDocument.PreserveWhitespace = false;
                xmlDocument.Load(xmlFilePath);

                TextoHelper.SubstituiCaracteresHTML(xmlDocument.ChildNodes[1].ChildNodes);
                xmlDocument.Save(xmlFilePath);

                var transmissao = new Transmissao(_servicoNfse, certificado);
                var resultConsultaXLM = transmissao.ConsultarNFSeRpsEnvio(xmlDocument);

                // No certificate is passed because this parser starts no further lookup.
                ProcessaRetorno_NFSePorRPS(resultConsultaXLM, nfse, path_Arquivos);

                File.Delete(xmlFilePath);
            }
        }

        /// <summary>
        /// Success is reached only when the reply contains InfNfse; otherwise NFSeCustomException
        /// is thrown and the record keeps the error defaults set below.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            // Defaults that hold if an exception leaves this method early.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            //Caso a prefeitura retorne vazio o valor, até pode acontecer em alguns casos, neste caso o jeito é representar uma nfse baseado na que chegou para não ter que consultar novamente.
            //Caso a situação 4 (nfse Gerados com sucesso) não esteja ok na leitura do arquivo atualizar manualmente a coluna na tabela CAD_NFSe.
            if (xmlDoc.GetElementsByTagName("InfNfse").Count > 0)
            {
                var infNfse = XMLHelper.FindNode(xmlDoc.ChildNodes, "InfNfse");
                if (infNfse != null)
                {
                    // Número de RPS já utilizado não emitir NF
                    //Verifica o cliente da Nota e o retorno do webservice, caso não bata o número de RPS já foi utilizado
                    var identificacaoTomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomador != null)
                    {
                        var tomadorCNPJ = XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");
                        if (tomadorCNPJ != null)
                        {
                            string tomadorCpfCnpjRetornoWS = string.Empty;

                            var tomadorCpf = XMLHelper.FindNode(tomadorCNPJ.ChildNodes, "Cpf");
                            if (tomadorCpf != null)
                            {
                                if (!string.IsNullOrEmpty(tomadorCpf.InnerText)) tomadorCpfCnpjRetornoWS = tomadorCpf.InnerText;
                            }
                            var tomadorCnpj = XMLHelper.FindNode(tomadorCNPJ.ChildNodes, "Cnpj");
                            if (tomadorCnpj != null)
                            {
                                if (!string.IsNullOrEmpty(tomadorCnpj.InnerText)) tomadorCpfCnpjRetornoWS = tomadorCnpj.InnerText;
                            }

                            // Cnpj is read after Cpf, so it wins when both are non-empty. The
                            // exception is raised only when the service returned a document that
                            // differs from Cli_CPF_CNPJ by exact string comparison.
                            if (!string.IsNullOrEmpty(tomadorCpfCnpjRetornoWS))
                            {
                                if (!tomadorCpfCnpjRetornoWS.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    //Ajusta o número da NF
                    var numeroNf = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    // Only a non-empty number replaces NumeroNFSe, which then names the saved
                    // invoice file.
                    if (!string.IsNullOrEmpty(numeroNf))
                        nfse.NumeroNFSe = numeroNf;
                }

                // Set whenever the InfNfse tag was counted, even if FindNode did not locate it.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";

                //Preenche o campo de XML de retorno caso tenha Nfse preenchido.
                nfse.RetornoXML = xmlRetorno;
                //Grava o codigo de verificação
                if (xmlDoc.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlDoc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                //Algumas observações são retornadas em uma tag chamada Outras informações e temos que adicionar ao Oberservações da nfse
                if (xmlDoc.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    var outrasInformacoes = xmlDoc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // Appended only when not already contained, so repeated queries do not
                    // duplicate the text; the same text is also stored in OutrasInformacoes and
                    // LinkNfse.
                    if (!nfse.MensagemAdicional.Contains(outrasInformacoes))
                        nfse.MensagemAdicional += string.Format(" {0}", outrasInformacoes);
                    nfse.OutrasInformacoes = outrasInformacoes;
                    nfse.LinkNfse = outrasInformacoes;
                }

                //Copia NFSe Autorizada
                var fileName_NFSe_Autorizada = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                // Example: NumeroNFSe 87 and CodEmpresas 3 give "NFSe_87_3.xml" in the
                // NFSe_Distribuicao folder.
                string nfseAutorizada = path_Arquivos.NFSe_Distribuicao + "\\" + fileName_NFSe_Autorizada;

                var nodeNfse = string.Empty;
                if (xmlDoc.GetElementsByTagName("Nfse").Count > 0) nodeNfse = xmlDoc.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(nodeNfse))
                {
                    // Reloading replaces xmlDoc with just the Nfse element, so the totals below
                    // are searched only in that fragment; without an Nfse element they are
                    // searched in the full reply.
                    xmlDoc.LoadXml(nodeNfse);
                    xmlDoc.Save(nfseAutorizada);
                }


                if (xmlDoc.GetElementsByTagName("Aliquota").Count > 0)
                {
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (xmlDoc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(xmlDoc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
            }
            else
            {
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }
        
        /// <summary>
        /// Builds the by-RPS query from provider identification plus the RPS number, series and
        /// type.
        /// </summary>
        private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            ConsultarNfseRpsEnvio rps = new ConsultarNfseRpsEnvio();
            rps.Prestador = new tcIdentificacaoPrestador();
            rps.Prestador.CpfCnpj = new tcCpfCnpj() { ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf, Item = nfse.Emi_CPF_CNPJ };
            // Unlike the batch request, the municipal registration is sent as stored, without
            // numeric parsing.
            rps.Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            rps.IdentificacaoRps = new tcIdentificacaoRps();

            long numeroRps = 0;
            // A non-numeric RPS number is sent as "0", and leading zeros are dropped.
            numeroRps = long.TryParse(nfse.NumeroRPS, out numeroRps) ? numeroRps : 0;
            rps.IdentificacaoRps.Numero = numeroRps.ToString();
            rps.IdentificacaoRps.Serie = nfse.SerieRPS;
            // A value outside -128..127 makes Convert.ToSByte throw OverflowException.
            rps.IdentificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return rps;
        }

        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }
    }
}
