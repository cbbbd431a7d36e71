/*
 * Queries the status of one issued NFSe by asking the municipal service for a number range that
 * starts and ends at that note's number. Consultar_SituacaoLote builds the request from the
 * issuer's document and municipal registration and writes it to a file in the query folder. It
 * then reloads the file, strips the declaration and namespace text, and sends it through
 * Transmissao. ProcessarRetorno writes the status, messages and verification data back onto the
 * same CAD_NFSe.
 */
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.IMP_2_04.Serializacao.servico_nfse;
using Jalritor.Util;
using System.IO;
using System.Text;
using System.Xml.Serialization;
using Evvavex.Util;
using System;
using System.Linq;

namespace Jalritor.NFS_e.IPM_2_04
{
    internal class ConsultasNFSe : Consultas
    {
        public ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) { }


        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            //Criar objeto de envio
            ConsultarNfseFaixaEnvio faixaEnvio = new ConsultarNfseFaixaEnvio();
            faixaEnvio.Prestador = new tcIdentificacaoPessoaEmpresa();

            tcCpfCnpj tcCnpj = new tcCpfCnpj();
            tcCnpj.Item = nfse.Emi_CPF_CNPJ;
            // Only digits are counted, so "123.456.789-09" gives 11 and is sent as Cpf, while
            // "12.345.678/0001-90" gives 14 and is sent as Cnpj. Item keeps the raw text,
            // punctuation included.
            tcCnpj.ItemElementName = nfse.Emi_CPF_CNPJ.Count(char.IsDigit) == 11 ? ItemChoiceType.Cpf : ItemChoiceType.Cnpj;
            faixaEnvio.Prestador.CpfCnpj = tcCnpj;

            //Inscrição no Serviço Municipais
            faixaEnvio.Prestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            //Da Faixa
            faixaEnvio.Faixa = new ConsultarNfseFaixaEnvioFaixa();

            //Página
            faixaEnvio.Pagina = "1";

            //N° da NFSe Inicial
            faixaEnvio.Faixa.NumeroNfseInicial = nfse.NumeroNFSe;

            //N° da NFSe Final
            faixaEnvio.Faixa.NumeroNfseFinal = nfse.NumeroNFSe;


            // Including NumeroNota and CodEmpresas keeps files of different notes and companies
            // apart, and FileMode.Create overwrites an earlier file with the same name.
            string arquivo_consulta = string.Format("consulta_situacao_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivo_consulta_endereco = path_Arquivos.NFSe_Consulta + @"\" + arquivo_consulta;

            XmlSerializer serializerConsulta = new XmlSerializer(typeof(ConsultarNfseFaixaEnvio));
            Stream streamConsulta = new FileStream(arquivo_consulta_endereco, FileMode.Create);
            StreamWriter SmConsulta = new StreamWriter(streamConsulta, Encoding.UTF8);
            serializerConsulta.Serialize(streamConsulta, faixaEnvio);
            streamConsulta.Close();

            if (File.Exists(arquivo_consulta_endereco))
            {
                var xmlTemp = new XmlDocument { PreserveWhitespace = false };
                xmlTemp.Load(arquivo_consulta_endereco);

                // After serialization, node 0 is the XML declaration, so index 1 is the root
                // element whose children get the character substitution.
                TextoHelper.SubstituiCaracteresHTML(xmlTemp.ChildNodes[1].ChildNodes);
                // Each assignment to InnerXml reparses the whole document, so the removals build
                // on one another before the result is saved.
                xmlTemp.InnerXml = xmlTemp.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
                xmlTemp.InnerXml = xmlTemp.InnerXml.Replace("<?xml version=\"1.0\"?>", string.Empty);
                xmlTemp.InnerXml = xmlTemp.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns=\"http://www.abrasf.org.br/nfse.xsd\"", string.Empty);

                xmlTemp.Save(arquivo_consulta_endereco);

                Transmissao transmissaoConsulta = new Transmissao(_servicoNfse, certificado);
                string retorno = transmissaoConsulta.ConsultarNFSe(nfse.Emi_CodigoTOM, xmlTemp);

                ProcessarRetorno(retorno, nfse);

                // The file is deleted only after the reply has been processed, so if
                // ProcessarRetorno throws, the file stays on disk.
                File.Delete(arquivo_consulta_endereco);
            }
        }

        #region Métodos Privados:

        /// <summary>
        /// Takes the status from whether error elements are present. On error it appends every
        /// Codigo text to SituacaoInfo, with a newline between each; for example, codes E1 and E2
        /// add "E1", a newline, then "E2". On success it copies the first CodigoVerificacao, Numero
        /// and DataEmissao values into the note.
        /// </summary>
        private void ProcessarRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            var xml = new XmlDocument();
            xml.LoadXml(xmlRetorno);

            // A "Correcao" or "ListaMensagemRetorno" element anywhere in the reply is treated as failure. Without them the
            // reply counts as success, so a success reply missing CodigoVerificacao, Numero or
            // DataEmissao throws on the [0] index.
            if (((XmlElement)xml.GetElementsByTagName("Correcao")[0]) != null || ((XmlElement)xml.GetElementsByTagName("ListaMensagemRetorno")[0]) != null)
            {
                int count = 0;
                foreach (XmlElement node in xml.GetElementsByTagName("Codigo"))
                {
                    if (count > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    nfse.SituacaoInfo += node.InnerText;

                    count++;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            }
            else
            {
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "Processado com Sucesso";

                // The same first CodigoVerificacao value is stored as both the protocol number and
                // the verification code.
                nfse.NumeroProtocolo = xml.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                nfse.Codigo_Verificacao = xml.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                nfse.NumeroNFSe = xml.GetElementsByTagName("Numero")[0].InnerText;

                nfse.DataRecebimento = xml.GetElementsByTagName("DataEmissao")[0].InnerText.Date();
            }
        }


        #endregion
    }
}
