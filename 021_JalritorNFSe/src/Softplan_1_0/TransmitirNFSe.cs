/*
 * Issues an NFS-e. Transmitir_NFSe maps the note's provider, service items and customer onto an
 * XmlProcessamentoNfpse and serializes it to the batch folder. It then cleans and signs the
 * document, saves it again and posts it through a new Transmissao. ProcessaRetorno turns the reply
 * into a situation: a JSON error sets Inconformidade, and an XML message sets Processado_Com_Erro.
 * Otherwise it stores the verification code, series and emission date, then runs a follow-up query
 * through ConsultaNFSe. GerarClasseNfpse fills the payload in three steps that each set separate
 * fields, so their order does not matter.
 */
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Softplan_1_0.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NFS_e.Softplan_1_0
{
    internal class TransmitirNFSe : Transmitir
    {
        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        {
        }

        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // For example, note 15 of company 3 gives nfse_lote_15_3.xml, and the file stays on
            // disk after sending.
            string xmlNfseArquivoTransmissao = Path.Combine(path_Arquivos.NFSe_Lote, string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas));

            var xmlNfseTransmissao = XMLHelper.SalvaClasseDiscoSerializadaXml<XmlProcessamentoNfpse>(xmlNfseArquivoTransmissao, GerarClasseNfpse(nfse));

            RemoveCaracteresEspeciais(ref xmlNfseTransmissao);

            AssinaXMLEnvio(certificado, ref xmlNfseTransmissao);

            // Saved again so the batch file holds the document that is actually sent.
            xmlNfseTransmissao.Save(xmlNfseArquivoTransmissao);

            var retorno = Transmitir(certificado, xmlNfseTransmissao);

            ProcessaRetorno(nfse, certificado, retorno);
        }

        private void ProcessaRetorno(CAD_NFSe nfse, X509Certificate2 certificado, string retorno)
        {
            //Caso tenhamos uma mensagem de erro, para finalizar o tratamento retornamos.
            if (!retorno.Contains("xmlNfpse"))
            {
                ResponseError error = ResponseError.Deserialize(retorno);
                if (error.ContemErro)
                {
                    nfse.SituacaoInfo = error.ToString();
                    // A JSON error body marks the note Inconformidade, whereas the cancellation
                    // and query paths only set SituacaoInfo.
                    nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                    return;
                }
            }

            var xml = XMLHelper.CarregarXmlMemoria(retorno);

            if (xml.GetElementsByTagName("message").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                // The message is appended rather than replaced, so any text already in
                // SituacaoInfo stays in front of it.
                nfse.SituacaoInfo += xml.GetElementsByTagName("message")[0].InnerText;
            }
            else
            {
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                // codigoVerificacao must be present. It becomes both the protocol and
                // Codigo_Verificacao, which the lote query and the cancellation later send.
                nfse.NumeroProtocolo = xml.GetElementsByTagName("codigoVerificacao")[0].InnerText;
                nfse.Codigo_Verificacao = xml.GetElementsByTagName("codigoVerificacao")[0].InnerText;
                nfse.SerieRPS = xml.GetElementsByTagName("numeroSerie")[0].InnerText;
                nfse.DataRecebimento = ConversorHelper.Date(xml.GetElementsByTagName("dataEmissao")[0].InnerText);
                // Runs the lote query right away with the updated note and the same certificate.
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_lote_rps);
            }
        }

        /// <summary>
        /// Gera o xml a ser enviado.
        /// </summary>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private XmlProcessamentoNfpse GerarClasseNfpse(CAD_NFSe nfse)
        {
            var xmlProcessamento = new XmlProcessamentoNfpse();

            Gerar_ListaNFSe_tcRps(xmlProcessamento, nfse);

            Gerar_Servico(xmlProcessamento, nfse);

            Gerar_Tomador(xmlProcessamento, nfse);

            return xmlProcessamento;
        }

        private void Gerar_ListaNFSe_tcRps(XmlProcessamentoNfpse Nfpse, CAD_NFSe nfse)
        {
            // TokenNFSeEmpresa is also what the cancellation sends as nuAedf, and a null RPS
            // number or additional data becomes an empty string.
            Nfpse.numeroAEDF = nfse.TokenNFSeEmpresa;
            Nfpse.identificacao = nfse.NumeroRPS ?? "";
            Nfpse.dadosAdicionais = nfse.OutrasInformacoes ?? "";
        }

        /// <summary>
        /// Grava a Tag do serviço
        /// </summary>
        /// <param name="Nfpse"></param>
        /// <param name="nfse"></param>
        private void Gerar_Servico(XmlProcessamentoNfpse Nfpse, CAD_NFSe nfse)
        {
            // The CFPS is chosen by destination. The same municipality code uses CFPSMunicipio.
            // The same state, ignoring letter case (for example SC and sc), uses
            // CFPSOutroMunicipio. Anything else uses CFPSOutroEstado.
            if (nfse.Emi_Cod_MunicipioIBGE == nfse.Cli_Cod_Municipio)
            {
                Nfpse.cfps = nfse.CFPSMunicipio;
            }
            else if (nfse.Emi_Estado.Equals(nfse.Cli_Estado, StringComparison.OrdinalIgnoreCase))
            {
                Nfpse.cfps = nfse.CFPSOutroMunicipio;
            }
            else
            {
                Nfpse.cfps = nfse.CFPSOutroEstado;
            }

            // The emission date is today's local date, not a date held by the note.
            Nfpse.dataEmissao = DateTime.Now.ToString("yyyy-MM-dd");
            Nfpse.valorTotalServicos = nfse.Valor_Total_Servicos.Round(2);
            Nfpse.valorISSQN = nfse.ISSQN.Round(2);
            // The base is sent only when ISS is due; with ISSQN 0 it is 0 whatever Base_Calculo
            // holds.
            Nfpse.baseCalculo = nfse.ISSQN > 0 ? nfse.Base_Calculo.Round(2) : 0;
            Nfpse.itensServico = new ItensServico();
            Nfpse.itensServico.itemServico = new List<ItemServico>();

            foreach (CAD_NFSeItem itemNota in nfse.ItensNota)
            {
                ItemServico item = new ItemServico();
                item.descricaoServico = itemNota.DescricaoItem;
                item.quantidade = itemNota.Quantidade.Round(2);
                item.valorTotal = itemNota.ValorServico.Round(2);
                item.valorUnitario = itemNota.ValorUnitario.Round(2);
                item.idCNAE = itemNota.CodigoTributacaoMunicipio.Int();
                // cst comes from the note's Emi_NaturezaOperacao, so every item carries the same
                // value.
                item.cst = nfse.Emi_NaturezaOperacao.Int();

                // Items get a base and rate only when the note's ISSQN is positive, and each
                // item's base is its own service value.
                if (nfse.ISSQN > 0)
                {
                    item.baseCalculo = itemNota.ValorServico.Round(2);
                    // The rate is stored as a percentage and sent as a fraction: 5 becomes 0.05.
                    // Rounding to four places keeps two decimals of the percentage, so 2.5% becomes 0.025.
                    item.aliquota = (nfse.AliquotaISS / 100).Round(4);
                }
                else
                {
                    item.baseCalculo = 0;
                    item.aliquota = 0;
                }

                Nfpse.itensServico.itemServico.Add(item);
            }
        }

        /// <summary>
        /// Grava a Tag Tomador.
        /// </summary>
        /// <param name="Nfpse"></param>
        /// <param name="nfse"></param>
        private void Gerar_Tomador(XmlProcessamentoNfpse Nfpse, CAD_NFSe nfse)
        {
            Nfpse.identificacaoTomador = nfse.Cli_CPF_CNPJ;
            Nfpse.razaoSocialTomador = nfse.Cli_RazaoSocial;
            Nfpse.logradouroTomador = nfse.Cli_Logradouro;
            Nfpse.bairroTomador = nfse.Cli_Bairro;
            Nfpse.ufTomador = nfse.Cli_Estado;
            Nfpse.complementoEnderecoTomador = nfse.Cli_Complemento;
            // An empty street number is sent as SN, and a blank municipal registration is sent as
            // 0.
            Nfpse.numeroEnderecoTomador = !string.IsNullOrEmpty(nfse.Cli_Numero) ? nfse.Cli_Numero : "SN";
            Nfpse.paisTomador = 1058;
            Nfpse.codigoPostalTomador = nfse.Cli_CEP;
            // The municipality code goes through decimal so the Int conversion can be applied to
            // it.
            Nfpse.codigoMunicipioTomador = ((decimal)nfse.Cli_Cod_Municipio).Int();
            Nfpse.inscricaoMunicipalTomador = !string.IsNullOrWhiteSpace(nfse.Cli_Inscricao_Municipal) ? nfse.Cli_Inscricao_Municipal : "0";
            Nfpse.emailTomador = nfse.Cli_email;
            Nfpse.telefoneTomador = nfse.Cli_Telefone.SomenteNumeros().Long();
        }

        /// <summary>
        /// Envia o xml para ser processado.
        /// </summary>
        /// <param name="certificado"></param>
        /// <param name="xml"></param>
        /// <returns></returns>
        private string Transmitir(X509Certificate2 certificado, XmlDocument xml)
        {
            // Each send opens a new Transmissao, which authenticates before posting.
            var transmissao = new Transmissao(_servicoNfse, certificado);
            return transmissao.Transmitir(xml);
        }

        private XmlDocument RemoveCaracteresEspeciais(ref XmlDocument xml)
        {
            if (string.IsNullOrEmpty(xml.InnerXml))
                return xml;
            // Only the root element's children go to the HTML character replacement, and an empty
            // document is returned unchanged.
            TextoHelper.SubstituiCaracteresHTML(xml.ChildNodes[1].ChildNodes);
            return xml;
        }

        private XmlDocument AssinaXMLEnvio(X509Certificate2 certificado, ref XmlDocument xml)
        {
            if (string.IsNullOrEmpty(xml.InnerXml))
                return xml;
            var assinaturaNfse = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, _servicoNfse);
            // Assinar receives the tag name valorTotalServicos here, whereas the cancellation
            // passes codigoVerificacao.
            var tagsAux = new System.Collections.Generic.List<string>() { "valorTotalServicos" };
            return assinaturaNfse.Assinar(xml, tagsAux, "");
        }
    }
}
