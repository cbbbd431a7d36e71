/*
 * Queries a submitted NFS-e in two HTTP steps. Consultar_LoteRPS sends the note's verification
 * code and municipal registration, and stores the returned Id and number in NumeroLote and
 * NumeroNFSe. It then chains into Consultar_NFSePorRPS, which asks for the note by NumeroLote. A
 * reply containing an xmlNfpse element marks the note processed, copies its verification code and
 * additional data, and saves the XML under the distribution folder. Consultar_SituacaoLote runs
 * the same chain, and each request opens a new Transmissao, which fetches its own token.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Softplan_1_0.Serializacao;
using Jalritor.NFS_e.UtilNfse;
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NFS_e.Softplan_1_0
{
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            string jsoRetorno = ConsultarLote(nfse, certificado);
            ProcessaRetornoLote(jsoRetorno, nfse, certificado, path_Arquivos);
        }

        private void ProcessaRetornoLote(string jsoRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // An Id of 0 is what flags an error, so a body with no Id also lands in the error
            // branch, where the same text is read again as a ResponseError.
            ConsultaCodigoVerificacaoResponse retorno = ConsultaCodigoVerificacaoResponse.Deserialize(jsoRetorno);

            //Caso tenhamos uma mensagem de erro, para finalizar o tratamento retornamos.
            if (retorno.ContemErro)
            {
                nfse.SituacaoInfo = ResponseError.Deserialize(jsoRetorno).ToString();
                return;
            }

            // NumeroLote receives the Id, and ConsultarNFSe then sends that value as the note
            // number in the next URL.
            nfse.NumeroLote = retorno.Id.ToString();
            nfse.NumeroNFSe = retorno.Numero.ToString();
            Consultar_NFSePorRPS(nfse, certificado, path_Arquivos);
        }

        private string ConsultarLote(CAD_NFSe nfse, X509Certificate2 certificado)
        {
            var transmissao = new Transmissao(_servicoNfse, certificado);
            return transmissao.ConsultarLote(nfse.Codigo_Verificacao, nfse.Emi_Inscricao_Municipal);
        }

        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            string jsonRetorno = ConsultarNFSe(nfse, certificado);
            ProcessaRetorno_NFSePorRPS(jsonRetorno, nfse, path_Arquivos);
        }

        private void ProcessaRetorno_NFSePorRPS(string retorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            //Caso tenhamos uma mensagem de erro, para finalizar o tratamento retornamos.
            if (!retorno.Contains("xmlNfpse"))
            {
                ResponseError error = ResponseError.Deserialize(retorno);
                if (error.ContemErro)
                {
                    nfse.SituacaoInfo = error.ToString();
                    return;
                }
            }
            // Cleaning happens after the error check and before the XML load, and the cleaned text
            // is also what RetornoXML keeps.
            retorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(retorno);


            var xml = XMLHelper.CarregarXmlMemoria(retorno);
            // A reply without an xmlNfpse element leaves the note unchanged.
            if (xml.GetElementsByTagName("xmlNfpse").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = retorno;

                // codigoVerificacao is optional here; without it, the stored code is kept.
                if(xml.GetElementsByTagName("codigoVerificacao").Count > 0)
                {
                    nfse.Codigo_Verificacao = xml.GetElementsByTagName("codigoVerificacao")[0].InnerText;
                }

                if (xml.GetElementsByTagName("dadosAdicionais").Count > 0)
                {
                    var dadosAdicionais = xml.GetElementsByTagName("dadosAdicionais")[0].InnerText;
                    // The text is appended only when it is not already present, so repeated
                    // queries don't duplicate it. For example, MensagemAdicional "Obs" with
                    // dadosAdicionais "Ref 9" becomes "Obs Ref 9", and a second query leaves it as
                    // it is.
                    if (!nfse.MensagemAdicional.Contains(dadosAdicionais))
                    {
                        nfse.MensagemAdicional += string.Format(" {0}", dadosAdicionais);
                    }

                    // OutrasInformacoes and LinkNfse both receive the same dadosAdicionais text.
                    nfse.OutrasInformacoes = dadosAdicionais;
                    nfse.LinkNfse = dadosAdicionais;
                }

                // The file is named by the NFS-e number from the lote query and the company code;
                // a file with the same name is overwritten.
                var xmlNfse = Path.Combine(path_Arquivos.NFSe_Distribuicao, string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas));
                xml.Save(xmlNfse);
            }
        }

        private string ConsultarNFSe(CAD_NFSe nfse, X509Certificate2 certificado)
        {
            var transmissao = new Transmissao(_servicoNfse, certificado);
            return transmissao.ConsultarNFSe(nfse.NumeroLote, nfse.Emi_Inscricao_Municipal);
        }

        internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Consultar_LoteRPS(nfse, certificado, path_Arquivos);
        }

        private XmlDocument AssinaXMLEnvio(X509Certificate2 certificado, ref XmlDocument xml)
        {
            if (string.IsNullOrEmpty(xml.InnerXml))
                return xml;

            var tagsAux = new System.Collections.Generic.List<string>() { "valorTotalServicos" };
            var assinaturaNfse = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, _servicoNfse);
            return assinaturaNfse.Assinar(xml, tagsAux, "");
        }
    }
}
