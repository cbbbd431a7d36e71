/*
 * Cancels an issued NFS-e with the municipal web service and records the outcome on the given
 * CAD_NFSe. Cancelar_NFSe drives the flow: Gera_Cancelamento builds a CancelarNfseEnvio from the
 * note, which is serialized to a file in the cancellation folder, reloaded as an XmlDocument, sent
 * through Transmissao, and the reply is handed to ProcessaRetorno before the file is deleted. The
 * _servicoNfse held by the base class supplies both the UnidadeGestora in the request and the
 * service settings for Transmissao. The caller sees the result only through the nfse fields
 * Situacao, DataCancelamento and SituacaoInfo.
 */
namespace Jalritor.NFS_e.Agile_1_0 {
    using System;
    using System.IO;
    using System.Linq;
    using System.Security.Cryptography.X509Certificates;
    using System.Text;
    using System.Xml;
    using System.Xml.Serialization;
    using Jalritor.NFS_e.Agile_1_0.Serializacao.servico_nfse;
    using Jalritor.NFS_e.Entidade;
    using Jalritor.NFS_e.UtilNfse;
    using static Jalritor.NFS_e.UtilNfse.AjustaRetorno;


    internal class CancelarNFSe : Cancelar {

        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe) : base(servicoNFSe) {

        }

        //
        // Resumo:
        //     Cancelar a NFS-e informada.
        //
        // Parâmetros:
        //   nfse:
        //     Dados da NFS-e a serem cancelados.
        //
        //   certificado:
        //     Informações do certificado digital a ser transmitido.
        internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos) {
            CancelarNfseEnvio CancelamentoNFSe = Gera_Cancelamento(nfse);
            // With NumeroNota 123 and CodEmpresas 4 the name is "cancelamento_nfse_123_4.xml", so
            // a second cancellation of the same note and company reuses and overwrites the same
            // file.
            string Path_Arquivo = string.Format("cancelamento_nfse_{0}_{1}.xml"
                                        , nfse.NumeroNota.ToString()
                                        , nfse.CodEmpresas.ToString());
            string Arquivo = path_Arquivos.NFSe_Cancelamento + @"\" + Path_Arquivo;
            //
            // Gera o arquivo de Cancelamento
            //
            XmlSerializer serializerPedido = new XmlSerializer(typeof(CancelarNfseEnvio));
            Stream stream = new FileStream(Arquivo, FileMode.Create);
            StreamWriter writer = new StreamWriter(stream, Encoding.UTF8);
            // The request is serialized straight onto the file stream, and closing it flushes the
            // bytes so the file is complete before it is checked and read back below.
            serializerPedido.Serialize(stream, CancelamentoNFSe);
            stream.Close();

            //
            // Transmiti o arquivo
            //
            if (File.Exists(Arquivo)) {
                // Loading with PreserveWhitespace false and saving back rewrites the file without
                // insignificant whitespace, and this same in-memory document is what gets
                // transmitted.
                XmlDocument xmlDocument = new XmlDocument();
                xmlDocument.PreserveWhitespace = false;
                xmlDocument.Load(Arquivo);
                xmlDocument.Save(Arquivo);

                Transmissao enviar = new Transmissao(_servicoNfse, certificado);
                string RetornoXml = enviar.Cancelar(xmlDocument);
                ProcessaRetorno(RetornoXml, nfse);
                // The file is removed only after the reply has been processed, so an exception in
                // transmission or parsing leaves it on disk.
                File.Delete(Arquivo);
            }
        }

        /// <summary>
        /// Processa o retorno e atualiza objetos nfe
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse) {
            // The reply text is cleaned by AjustaRetorno before LoadXml parses it.
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlRetorno);

            //
            // Verifica se NFS-e foi cancelada
            //
            string Codigo_Retorno = string.Empty;
            // The first DataHora element wins, and DataHoraCancelamento is read only when the
            // reply has no DataHora at all.
            if (xmlDoc.GetElementsByTagName("DataHora").Count > 0) {
                Codigo_Retorno = xmlDoc.GetElementsByTagName("DataHora")[0].InnerText;
            } else {
                if (xmlDoc.GetElementsByTagName("DataHoraCancelamento").Count > 0) {
                    Codigo_Retorno = xmlDoc.GetElementsByTagName("DataHoraCancelamento")[0].InnerText;
                }
            }
            if (Codigo_Retorno != string.Empty) {
                DateTime DataCancelamento;
                // A date text that TryParse rejects still marks the note cancelled, with the
                // current local time as its date.
                nfse.DataCancelamento = DateTime.TryParse(Codigo_Retorno, out DataCancelamento) ? DataCancelamento : DateTime.Now;
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }
            //
            // Captura erros do Envio do Lote
            //
            if (xmlDoc.GetElementsByTagName("Codigo").Count > 0) {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                int Qtde_Erros = xmlDoc.GetElementsByTagName("Codigo").Count;
                for (int i = 0; i < Qtde_Erros; i++) {
                    string CodErro = xmlDoc.GetElementsByTagName("Codigo")[i].InnerText.Trim();
                    // Mensagem is read by the same index, so the reply is expected to hold a
                    // Mensagem for every Codigo.
                    string DescErro = xmlDoc.GetElementsByTagName("Mensagem")[i].InnerText;
                    string Correcao = "";
                    // Correcao is optional per error; a missing one leaves an empty text in the
                    // message.
                    if (xmlDoc.GetElementsByTagName("Correcao").Count > i)
                        Correcao = xmlDoc.GetElementsByTagName("Correcao")[i].InnerText;
                    // Code E79 is treated as already cancelled; the date is set to now only
                    // when the reply holds no cancellation date.
                    if (CodErro.Equals("E79")) {
                        // Situacao is Inconformidade here unless an earlier E79 in this loop
                        // already set Cancelado, so only the first E79 acts.
                        if (nfse.Situacao != TipoSituacaoNFSe.Cancelado) {
                            nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                            if (Codigo_Retorno == string.Empty) nfse.DataCancelamento = DateTime.Now;
                        }
                    }
                    // Entries are appended to any existing SituacaoInfo, separated by a newline
                    // only from the second error on; two errors give two lines in "Erro:code |
                    // Mensagem:text | Correção:text" form.
                    if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", CodErro, DescErro, Correcao);
                }
            }
        }

        //
        // Monta a mensagem para Cancelar a Nota Fiscal de Serviço
        //
        private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse) {

            // Fills the request tree top-down: management unit, cancellation order, note
            // identification, then provider identity.
            CancelarNfseEnvio Cancelamento = new CancelarNfseEnvio();

            Cancelamento.UnidadeGestora = _servicoNfse.UnidadeGestora;

            //
            // Pedido de Cancelamento
            //
            tcPedidoCancelamento Pedido = Cancelamento.PedidoCancelamento = new tcPedidoCancelamento();
            Pedido.Versao = "1.00";
            Pedido.JustificativaCancelamento = nfse.MotivoCancelamento;
            // For this IBGE municipality code the cancellation code is always "1", ignoring
            // nfse.CodigoCancelamento.
            if (nfse.Emi_Cod_MunicipioIBGE == 5108501) {
                // Sorriso-MT
                Pedido.CodigoCancelamento = "1";
            } else {
                Pedido.CodigoCancelamento = nfse.CodigoCancelamento.ToString();
            }

            //
            // Identificação da Nota Fiscal
            //
            tcIdentificacaoNfse Identificacao = Pedido.IdentificacaoNfse = new tcIdentificacaoNfse();
            Identificacao.Numero = nfse.NumeroNFSe;

            //
            // Dados do Prestador de Serviços
            //
            tcIdentificacaoPrestador IdentificacaoPrestador = Identificacao.IdentificacaoPrestador = new tcIdentificacaoPrestador();
            // The choice counts every character of the string, so an unformatted 14-digit value
            // gives Cnpj and an 11-digit one gives Cpf, while punctuation also adds to the count.
            tcCpfCnpj Cnpj = new tcCpfCnpj {
                ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? ItemChoiceType.Cnpj : ItemChoiceType.Cpf,
                Item = nfse.Emi_CPF_CNPJ
            };
            IdentificacaoPrestador.CpfCnpj = Cnpj;
            IdentificacaoPrestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;
            // ----------------------------------------------------------------------------
            // o Token do prestador passa a ser a forma autenticação do prestador!
            IdentificacaoPrestador.Item = nfse.TokenNFSeEmpresa;
            // ----------------------------------------------------------------------------

            return Cancelamento;
        }
    }
}
