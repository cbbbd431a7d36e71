/*
 * Queries the municipal web service for the situation of an RPS lot that was already sent, and
 * records the reply on the CAD_NFSe record. Consultar_SituacaoLote builds the request with
 * Gera_LoteRPS, using the lot number kept in NumeroProtocolo. It writes the request to a file in
 * the NFSe_Consulta folder, rewrites its namespaces, strips special characters and sends it
 * through Transmissao. ProcessaRetorno_SituacaoLote then sets Situacao and SituacaoInfo and, on
 * success, starts a note query by RPS. The file is deleted once the reply has been processed.
 */
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Helpers;
using Jalritor.NFS_e.IssDigital_1_0.Serializacao.ConsultaLote;
using Jalritor.Util;

namespace Jalritor.NFS_e.IssDigital_1_0
{
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        /// <summary>
        /// Requires nfse.NumeroProtocolo to hold the lot number that TransmitirNFSe.ProcessaRetorno
        /// stored from the reply to the original send.
        /// </summary>
        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            ReqConsultaLote loteRps = Gera_LoteRPS(nfse);

            // Serializa o lote e salva na pasta de envio do lote, e após envio do lote o mesmo deve ser arquivado.
            string filename = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // Note 15 of company 3 gives consulta_lote_rps15_3.xml. A repeated query for the same
            // note overwrites that file, because FileMode.Create is used.
            string path = path_Arquivos.NFSe_Consulta + "\\" + filename;

            XmlSerializer serializer = new XmlSerializer(typeof(ReqConsultaLote));
            System.IO.Stream fs = new System.IO.FileStream(path, System.IO.FileMode.Create);
            System.IO.StreamWriter sw = new System.IO.StreamWriter(fs, System.Text.Encoding.UTF8);

            serializer.Serialize(fs, loteRps);
            fs.Close();

            // Remove dados e localicações especiais, envia
            if (System.IO.File.Exists(path))
            {
                XmlDocument doc = new XmlDocument();
                doc.PreserveWhitespace = false;
                doc.Load(path);
                // The serializer's default xsd declaration is dropped. The xsi declaration is
                // replaced by the ns1, tipos and xsi declarations plus a schemaLocation for
                // ReqConsultaLote.xsd. Both replacements only match the exact attribute text that
                // the serializer writes.
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                doc.InnerXml = doc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "xmlns:ns1=\"http://localhost:8080/WsNFe2/lote\" xmlns:tipos=\"http://localhost:8080/WsNFe2/tp\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xsi:schemaLocation=\"http://localhost:8080/WsNFe2/lote http://localhost:8080/WsNFe2/xsd/ReqConsultaLote.xsd\"");

                // Remover os caracteres especiais no XML
                CaracteresEspeciais caracteresEspeciais = new CaracteresEspeciais();
                // The serializer writes an XML declaration first, so ChildNodes[1] is the root
                // element. The document is saved after cleanup so the file matches what is sent.
                caracteresEspeciais.RemoverCaracteresEspeciais(doc.ChildNodes[1].ChildNodes);
                doc.Save(path);

                // Envia o lote
                Transmissao transmiteNotaFiscal = new Transmissao(_servicoNfse, certificado);
                string retornoTransmissao = transmiteNotaFiscal.ConsultarLoteRPSEnvio(doc);
                ProcessaRetorno_SituacaoLote(retornoTransmissao, nfse, certificado, path_Arquivos);

                System.IO.File.Delete(path);
            }
        }
        /// <summary>
        /// Any Codigo element marks the note Inconformidade. Each Codigo is paired with the
        /// Descricao at the same position, and each pair becomes one line of SituacaoInfo. A reply
        /// with no Codigo counts as success.
        /// </summary>
        private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlRetorno);

            if (doc.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                // SituacaoInfo is cleared first, so a repeated query does not pile up messages
                // from earlier replies. For example, codes 100 and 203 give two lines, and
                // Situacao ends as Aguardando.
                nfse.SituacaoInfo = string.Empty;

                string retcodigo = string.Empty;
                string retdescricao = string.Empty;
                int qtdErros = doc.GetElementsByTagName("Codigo").Count;

                for (int i = 0; i < qtdErros; i++)
                {
                    retcodigo = doc.GetElementsByTagName("Codigo")[i].InnerText;
                    retdescricao = doc.GetElementsByTagName("Descricao")[i].InnerText.Replace("\n", "");
                    if (i > 0)
                        nfse.SituacaoInfo += System.Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1}", retcodigo, retdescricao);

                    //RPS já processado // A existência de NFS-e interligada com a RPS informada.
                    if (retcodigo.Equals("203"))
                    {
                        // Aguarda e tenta consultar novamente mais tarde
                        nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    }

                    //Nota autorizada.
                    else if (retcodigo.Equals("218"))
                    {
                        // This replaces the lines gathered so far with the success text, although
                        // later codes in the same loop still append to it.
                        nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                        nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                        // Consultar nota
                        ConsultaNFSe consulta = new ConsultaNFSe();
                        consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                    }
                }
            }
            else
            {
                nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                // Consultar nota
                ConsultaNFSe consulta = new ConsultaNFSe();
                consulta.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
            }
        }
        /// <summary>
        /// Only the header is filled. Convert.ToUInt16 throws if Emi_CodigoTOM is not a number from
        /// 0 to 65535.
        /// </summary>
        private ReqConsultaLote Gera_LoteRPS(CAD_NFSe nfse)
        {
            ReqConsultaLote loteRps = new ReqConsultaLote();

            ReqConsultaLoteCabecalho cabecalho = loteRps.Cabecalho = new ReqConsultaLoteCabecalho();
            cabecalho.CodCidade = System.Convert.ToUInt16(nfse.Emi_CodigoTOM);
            cabecalho.CPFCNPJRemetente = nfse.Emi_CPF_CNPJ;
            cabecalho.NumeroLote = Jalritor.Util.ConversorHelper.Long(nfse.NumeroProtocolo);

            return loteRps;
        }
    }
}
