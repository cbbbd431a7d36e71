/*
 * Builds query requests for a municipal NFS-e web service, sends them and writes the replies back
 * onto the CAD_NFSe record. Each request object is filled from the record and serialized to a file
 * in the query folder. The file is reloaded as an XmlDocument, its namespace declarations are
 * rewritten and its text is passed through TextoHelper, then it is sent through Transmissao and
 * the reply is parsed. The lot query reads the reply's error codes, and on code 218 or on a reply
 * with no Codigo element it starts a follow-up query by RPS through ConsultaNFSe. The RPS query is
 * also signed, and its reply sets the NFS-e number and verification code and saves the Nota
 * element to the distribution folder.
 */
using Jalritor.NFS_e.Entidade;
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.IssDSF_1_0
{
    /// <summary>
    /// Issues the lot and RPS queries for this service, using the _servicoNfse settings from the
    /// base class to build a Transmissao for each call.
    /// </summary>
    internal class ConsultasNFSe : Consultas
    {
        #region Estrututuras do Construtor        
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe)
        {
            
        }
        #endregion

        #region Sobreposição do Métodos

        /// <summary>
        /// A lot query is answered by the lot-situation query with the same arguments, so both
        /// overrides behave identically.
        /// </summary>
        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_SituacaoLote(nfse, certificado, path_Arquivos);
        }

        /// <summary>
        /// Flow: build request, write temp file, rewrite namespaces, sign, save, send, process
        /// reply, delete the file. The file is deleted only after the reply is processed, so if
        /// sending or processing throws, the file stays in the query folder.
        /// </summary>
        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Serializacao.ConsultaNFSeRPS.ReqConsultaNFSeRPS xmlNFSe = Gera_NFSePorRPS(nfse);
            // For example, NumeroNota 15 and CodEmpresas 3 give consulta_nfse_por_rps_15_3.xml;
            // FileMode.Create overwrites an earlier file of the same name.
            String caminho = String.Format(@"consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            caminho = path_Arquivos.NFSe_Consulta + @"\" + caminho;

            XmlSerializer serializer = new XmlSerializer(typeof(Serializacao.ConsultaNFSeRPS.ReqConsultaNFSeRPS));

            Stream fs = new FileStream(caminho, FileMode.Create);

            StreamWriter s = new StreamWriter(fs, Encoding.UTF8);

            // XmlSerializer's default output declares the xsi and xsd namespaces on the root, and
            // the text replacements below depend on finding those exact declarations.
            serializer.Serialize(fs, xmlNFSe);

            fs.Close();

            if (File.Exists(caminho))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(caminho);
                // Replace matches literal text, so if the declaration is written differently,
                // nothing is removed and no error is raised.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                // The xsi declaration is swapped for the prefixed namespaces and schema location
                // of this request's schema, keeping xsi itself declared.
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "xmlns:ns1=\"http://localhost:8080/WsNFe2/lote\" xmlns:tipos=\"http://localhost:8080/WsNFe2/tp\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xsi:schemaLocation=\"http://localhost:8080/WsNFe2/lote http://localhost:8080/WsNFe2/xsd/ReqConsultaNFSeRPS.xsd\"");
                // ChildNodes[1] is taken as the root, on the basis that node 0 is the XML
                // declaration the serializer writes; the root's children are passed to
                // TextoHelper.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);

                #region Assinar

                AssinarNFSe assinar = null;
                // Only the Lote element is signed, located through its Id attribute, which
                // GeraLote fills with "L" plus the lot number.
                var nodeTagAssinatura = new System.Collections.Generic.List<string>() { "Lote" };

                assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_consultar_nfse_rps, null);
                // Signing comes after every InnerXml rewrite, because any later change to the
                // signed Lote element would no longer match its signature.
                xmlDoc = assinar.Assinar(xmlDoc, nodeTagAssinatura, "Id");

                #endregion

                // Overwrites the temp file with the signed document before it is sent.
                xmlDoc.Save(caminho);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                var strXml_ConsultaRPS = transmissao.ConsultarNFSeRpsEnvio(xmlDoc);
                ProcessaRetorno_NFSePorRPS(strXml_ConsultaRPS, nfse, path_Arquivos);
                File.Delete(caminho);
            }
        }
        
        /// <summary>
        /// Situacao starts as Processado_Com_Erro and becomes Processado_Com_Sucesso only on the
        /// Nota path; a reply with no Nota element throws instead of returning.
        /// </summary>
        private void ProcessaRetorno_NFSePorRPS(String xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRet = new XmlDocument();
            xmlRet.LoadXml(xmlRetorno);
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (xmlRet.GetElementsByTagName("Nota").Count > 0)
            {
                #region Busca tipador para comparar com o que esta na base de dados, validar se o RPS ja nao foi utilizado
                XmlNode NodeNota = XMLHelper.FindNode(xmlRet.ChildNodes, "Nota");

                if (NodeNota != null)
                {
                    XmlNode NodeTomador = XMLHelper.FindNode(NodeNota.ChildNodes, "CPFCNPJTomador");

                    if (NodeTomador != null)
                    {
                        String cpfCpnjTomador = NodeTomador.InnerText;

                        if (!String.IsNullOrEmpty(cpfCpnjTomador))
                        {
                            // Exact string comparison: a non-empty tomador CPF/CNPJ that differs
                            // from the record's, even only in formatting, is taken to mean the RPS
                            // number already belongs to another note, and the method throws before
                            // any success state is set.
                            if (!cpfCpnjTomador.Equals(nfse.Cli_CPF_CNPJ))
                                throw new NFSeCustomException(String.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                        }
                    }

                    String NumeroNota = XMLHelper.FindNode(NodeNota.ChildNodes, "NumeroNota").InnerText;
                    // NumeroNFSe is overwritten only when the reply carries a non-empty note
                    // number, otherwise the record keeps its earlier value.
                    if (!String.IsNullOrEmpty(NumeroNota))
                        nfse.NumeroNFSe = NumeroNota;
                }

                #endregion

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // The whole cleaned reply is kept on the record before xmlRet is reloaded below
                // with only the Nota element.
                nfse.RetornoXML = xmlRetorno;

                // Takes the first CodigoVerificacao element anywhere in the reply; if there is
                // none, the record's code is left unchanged.
                if (xmlRet.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = xmlRet.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                #region Salva a  retorno NFSe no diretório de distribuicao

                // For example, NumeroNFSe 480 and CodEmpresas 3 give NFSe_480_3.xml in the
                // distribution folder.
                string strDistribuicao = String.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                string xmlDistribuicao = path_Arquivos.NFSe_Distribuicao + @"\" + strDistribuicao;
                string nodeNotaXML = string.Empty;
                if (xmlRet.GetElementsByTagName("Nota").Count > 0)
                    nodeNotaXML = xmlRet.GetElementsByTagName("Nota").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(nodeNotaXML))
                {
                    // Reloading xmlRet with the first Nota element's outer XML makes that element
                    // the saved document's root, so the file holds that note alone.
                    xmlRet.LoadXml(nodeNotaXML);
                    xmlRet.Save(xmlDistribuicao); 
                }

                #endregion
            }
            else
            {
                throw new NFSeCustomException(String.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        /// <summary>
        /// Header, lot and RPS list are built in that order; GeraLote returns the lot object to
        /// which the single-RPS list is attached.
        /// </summary>
        private Serializacao.ConsultaNFSeRPS.ReqConsultaNFSeRPS Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            Serializacao.ConsultaNFSeRPS.ReqConsultaNFSeRPS consulta = new Serializacao.ConsultaNFSeRPS.ReqConsultaNFSeRPS();

            GeraCabecalho(consulta, nfse);
            Serializacao.ConsultaNFSeRPS.tpLoteConsultaNFSe lote = GeraLote(consulta, nfse);
            GeraListaRPSConsulta(lote, nfse);

            return consulta;
        }
        private void GeraCabecalho(Serializacao.ConsultaNFSeRPS.ReqConsultaNFSeRPS consulta, CAD_NFSe nfse)
        {
            Serializacao.ConsultaNFSeRPS.ReqConsultaNFSeRPSCabecalho NFSeRPSCabecalho = consulta.Cabecalho = new Serializacao.ConsultaNFSeRPS.ReqConsultaNFSeRPSCabecalho();

            // Convert.ToUInt16 throws if the city code does not fit in 0 to 65535.
            NFSeRPSCabecalho.CodCidade = Convert.ToUInt16(nfse.Emi_CodigoTOM);
            NFSeRPSCabecalho.CPFCNPJRemetente = nfse.Emi_CPF_CNPJ;
            // Header values are fixed, apart from the city code and the sender's CPF/CNPJ.
            NFSeRPSCabecalho.transacao = true;
            NFSeRPSCabecalho.Versao = 1;
        }
        private Serializacao.ConsultaNFSeRPS.tpLoteConsultaNFSe GeraLote(Serializacao.ConsultaNFSeRPS.ReqConsultaNFSeRPS consulta, CAD_NFSe nfse)
        {
            consulta.Lote = new Serializacao.ConsultaNFSeRPS.tpLoteConsultaNFSe();

            // For example, NumeroLote 27 gives Id "L27"; this is the Id the signature step
            // references.
            consulta.Lote.Id = String.Format("L{0}", nfse.NumeroLote);
            return consulta.Lote;
        }
        private void GeraListaRPSConsulta(Serializacao.ConsultaNFSeRPS.tpLoteConsultaNFSe lote, CAD_NFSe nfse)
        {
            // A one-element array, so each request queries exactly one RPS.
            Serializacao.ConsultaNFSeRPS.tpRPSConsultaNFSe[] RPSConsulta = lote.RPSConsulta =
                new Serializacao.ConsultaNFSeRPS.tpRPSConsultaNFSe[1];

            Serializacao.ConsultaNFSeRPS.tpRPSConsultaNFSe RPSNfse = new Serializacao.ConsultaNFSeRPS.tpRPSConsultaNFSe();
            RPSConsulta[0] = RPSNfse;

            // Pads to nine characters, e.g. "12345" becomes "000012345"; longer values are left as
            // they are.
            RPSNfse.InscricaoMunicipalPrestador = nfse.Emi_Inscricao_Municipal.PadLeft(9, '0');
            RPSNfse.NumeroRPS = Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS);
            // The series is always 99 here; nfse.SerieRPS is not used in the request, only in
            // error messages.
            RPSNfse.SeriePrestacao = 99;
        }

        #endregion

        #region Métodos Princiais para manipulação da NFSe
        /// <summary>
        /// Follows the same file and namespace flow as the RPS query, but the request is sent
        /// unsigned and identifies the lot by NumeroProtocolo.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Serializacao.ConsultaLote.ReqConsultaLote xmlNFSe = Gera_LoteRPS(nfse);
            // Unlike the RPS file name, there is no underscore after "rps": NumeroNota 15 and
            // CodEmpresas 3 give consulta_lote_rps15_3.xml.
            String caminho = String.Format(@"consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            caminho = path_Arquivos.NFSe_Consulta + @"\" + caminho;

            XmlSerializer serializer = new XmlSerializer(typeof(Serializacao.ConsultaLote.ReqConsultaLote));

            Stream fs = new FileStream(caminho, FileMode.Create);

            StreamWriter s = new StreamWriter(fs, Encoding.UTF8);

            serializer.Serialize(fs, xmlNFSe);

            fs.Close();

            if (File.Exists(caminho))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.PreserveWhitespace = false;
                xmlDoc.Load(caminho);
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                xmlDoc.InnerXml = xmlDoc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "xmlns:ns1=\"http://localhost:8080/WsNFe2/lote\" xmlns:tipos=\"http://localhost:8080/WsNFe2/tp\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xsi:schemaLocation=\"http://localhost:8080/WsNFe2/lote http://localhost:8080/WsNFe2/xsd/ReqConsultaLote.xsd\"");
                // The same ChildNodes[1] root assumption as the RPS query applies.
                TextoHelper.SubstituiCaracteresHTML(xmlDoc.ChildNodes[1].ChildNodes);
                xmlDoc.Save(caminho);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                var strXml = transmissao.ConsultarLoteRPSEnvio(xmlDoc);
                ProcessaRetorno_SituacaoLote(strXml, nfse, certificado, path_Arquivos);
                // As in the RPS query, the file is left on disk if sending or processing throws.
                File.Delete(caminho);
            }
        }

        /// <summary>
        /// Sets Situacao and SituacaoInfo from the reply's error codes and may run a follow-up RPS
        /// query. Any exception from that query propagates, while any other failure falls to the
        /// text-splitting path in the catch.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(String xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument xmlRet = new XmlDocument();

            // Marks that the follow-up query has started, so the catch rethrows its exceptions
            // instead of treating them as an unreadable reply.
            bool consultaRpsIniciada = false;
            try
            {
                xmlRet.LoadXml(xmlRetorno);
                if (xmlRet.GetElementsByTagName("Codigo").Count > 0)
                {
                    // Inconformidade is the default once any code is present; only codes 203 and
                    // 218 change Situacao.
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                    nfse.SituacaoInfo = string.Empty;
                    String _codigo = string.Empty;
                    String _descricao = string.Empty;

                    // GetElementsByTagName matches the name wherever it occurs, so nested Codigo
                    // elements count too.
                    int count = xmlRet.GetElementsByTagName("Codigo").Count;
                    //Vai Percorrer todos codigos de Erro armazenando em uma string
                    for (int i = 0; i < count; i++)
                    {
                        _codigo = xmlRet.GetElementsByTagName("Codigo")[i].InnerText;
                        // Descricao is read at the same index as Codigo, which assumes the two
                        // appear in matching pairs and in the same order.
                        _descricao = xmlRet.GetElementsByTagName("Descricao")[i].InnerText.Replace("\n", "");
                        // Concatenar caracteres Enter aos itens Subsequentes;
                        if (i > 0)
                            nfse.SituacaoInfo += Environment.NewLine;

                        nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1}", _codigo, _descricao);

                        //Codigo referente a confirmação da emissão da NFSe, neste caso ela ainda não foi gerada, somente o RPS foi armazenado
                        if (_codigo.Equals("203"))
                        {
                            // This resets the accumulated text. With codes 100 then 203, only the
                            // waiting message remains. With 203 then 100, the waiting message is
                            // followed by a new line and "Erro:100 | Mensagem:…", while Situacao
                            // stays Aguardando.
                            nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                            nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                        }
                        //Código que confirma que a NFSe converteu com sucesso
                        else if (_codigo.Equals("218"))
                        {
                            nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                            ConsultaNFSe _consultaObj = new ConsultaNFSe();

                            consultaRpsIniciada = true;
                            // Runs inside the loop, so each 218 code starts another follow-up
                            // query.
                            _consultaObj.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                        }
                    }
                }
                else
                {
                    // A reply with no Codigo element at all is treated as a converted note and
                    // also leads to the RPS query.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    ConsultaNFSe _consultaObj = new ConsultaNFSe();

                    consultaRpsIniciada = true;
                    _consultaObj.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
            catch (Exception)
            {
                if (consultaRpsIniciada)
                    throw;
                // This path runs when the reply could not be parsed or a step above, other than
                // the chained RPS query, threw, and it
                // falls back to splitting the raw text. Index 1 is the content of the first Erro
                // element when text precedes it.
                String[] XMLRetorno = xmlRetorno.Split(new String[] { "<Erro>", "</Erro>" }, StringSplitOptions.RemoveEmptyEntries);

                // The text before the first </Codigo> is taken as the code. For
                // "<Codigo>203</Codigo><Descricao>x</Descricao>", the pieces are "203" and the
                // Descricao part, so index 0 is "203".
                String _codigo = XMLRetorno[1].Split(new String[] { "<Codigo>", "</Codigo>" }, StringSplitOptions.RemoveEmptyEntries)[0];
                // The same splitting on Descricao tags gives "<Codigo>203</Codigo>" and "x", so
                // index 1 is the description.
                String _descricao = XMLRetorno[1].Split(new String[] { "<Descricao>", "</Descricao>" }, StringSplitOptions.RemoveEmptyEntries)[1];

                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                // Appends without resetting, so any text set before the failure stays in front of
                // this error.
                nfse.SituacaoInfo += String.Format("Erro:{0} | Mensagem:{1}", _codigo, _descricao);
            }

        }

        private Serializacao.ConsultaLote.ReqConsultaLote Gera_LoteRPS(CAD_NFSe nfse)
        {
            Serializacao.ConsultaLote.ReqConsultaLote consulta = new Serializacao.ConsultaLote.ReqConsultaLote();
            Serializacao.ConsultaLote.ReqConsultaLoteCabecalho cabecalho = consulta.Cabecalho = new Serializacao.ConsultaLote.ReqConsultaLoteCabecalho();

            cabecalho.CodCidade = Convert.ToUInt16(nfse.Emi_CodigoTOM);
            cabecalho.CPFCNPJRemetente = nfse.Emi_CPF_CNPJ;
            cabecalho.NumeroLote = Evvavex.Util.ConversorHelper.Long(nfse.NumeroProtocolo);

            return consulta;
        }

        #endregion
    }

    /// <summary>
    /// Wraps the service's SOAP operations. Each method opens a new client over a default
    /// BasicHttpBinding to the URL held in the service settings for its operation, sends the
    /// document's InnerXml as a string and returns the raw reply text.
    /// </summary>
    internal class Transmissao
    {
        private X509Certificate2 _certificado;
        private SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Sends a lot of RPS to the reception URL through the client's enviar operation.
        /// </summary>
        internal String EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            System.ServiceModel.BasicHttpBinding bind = new System.ServiceModel.BasicHttpBinding();
            System.ServiceModel.EndpointAddress point = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            NFSe_Services_IssDSF_1_0.LoteRpsClient consumindo = new NFSe_Services_IssDSF_1_0.LoteRpsClient(bind, point);
            var result = consumindo.enviar(xmlDoc.InnerXml);
            consumindo.Close();

            return result;
        }

        /// <summary>
        /// Used by the lot-situation query; calls consultarLote at the lot-query URL.
        /// </summary>
        internal String ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            System.ServiceModel.BasicHttpBinding bind = new System.ServiceModel.BasicHttpBinding();
            System.ServiceModel.EndpointAddress point = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);
            NFSe_Services_IssDSF_1_0.LoteRpsClient consumindo = new NFSe_Services_IssDSF_1_0.LoteRpsClient(bind, point);
            var result = consumindo.consultarLote(xmlDoc.InnerXml);
            consumindo.Close();

            return result;
        } 

        /// <summary>
        /// Used by the RPS query; calls consultarNFSeRps at the query-by-RPS URL.
        /// </summary>
        internal String ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            System.ServiceModel.BasicHttpBinding bind = new System.ServiceModel.BasicHttpBinding();
            System.ServiceModel.EndpointAddress point = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);
            NFSe_Services_IssDSF_1_0.LoteRpsClient consumindo = new NFSe_Services_IssDSF_1_0.LoteRpsClient(bind, point);
            var result = consumindo.consultarNFSeRps(xmlDoc.InnerXml);
            consumindo.Close();

            return result;
        }

        /// <summary>
        /// Sends a cancellation request to the cancel URL and returns the service's reply unparsed.
        /// </summary>
        internal String Cancelar(XmlDocument xmlDoc)
        {
            System.ServiceModel.BasicHttpBinding bind = new System.ServiceModel.BasicHttpBinding();
            System.ServiceModel.EndpointAddress point = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLCancelarNfse);
            NFSe_Services_IssDSF_1_0.LoteRpsClient consumindo = new NFSe_Services_IssDSF_1_0.LoteRpsClient(bind, point);
            var result = consumindo.cancelar(xmlDoc.InnerXml);
            consumindo.Close();

            return result;
        }
    }
}
