/*
 * Looks up an NFSe by the RPS number, series and type stored on a CAD_NFSe record. Gera_NFSePorRPS
 * builds the request. Consultar_NFSePorRPS serializes it to a temporary file in the consultation
 * folder, normalizes it and sends it through Transmissao. ProcessaRetorno_NFSePorRPS writes the
 * result onto the record: the NFSe number, verification code, link and returned tax values. It
 * also saves the Nfse element to the distribution folder. A reply without InfNfse, or with a
 * different customer document, throws NFSeCustomException, which leaves the temporary file in
 * place.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Serialization;

using Evvavex.Util;

using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.DataSmart_2_01
{
    internal class ConsultasNFSe : Consultas
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            Serializacao.servico_nfse.ConsultarNfseRpsEnvio ConsultarNfseRpsEnv = Gera_NFSePorRPS(nfse);

            // The temporary file is named by note number and company code, for example
            // consulta_nfse_por_rps_123_7.xml. FileMode.Create overwrites any leftover file with
            // the same name.
            var arquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            var pathNFSePorRPS = path_Arquivos.NFSe_Consulta + "\\" + arquivo;

            var xsl = new XmlSerializer(typeof(Serializacao.servico_nfse.ConsultarNfseRpsEnvio));
            System.IO.Stream stream = new FileStream(pathNFSePorRPS, FileMode.Create);
            StreamWriter sw = new StreamWriter(stream, System.Text.Encoding.UTF8);
            xsl.Serialize(stream, ConsultarNfseRpsEnv);
            stream.Close();

            if (System.IO.File.Exists(pathNFSePorRPS))
            {
                XmlDocument docXml = new XmlDocument();
                docXml.PreserveWhitespace = false;
                docXml.Load(pathNFSePorRPS);

                // Index 1 is the root element, because index 0 is the declaration that
                // XmlSerializer writes.
                TextoHelper.SubstituiCaracteresHTML(docXml.ChildNodes[1].ChildNodes);

                docXml.Save(pathNFSePorRPS);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                // The reply comes back as a string with the envelope and the ns2 prefixes already
                // removed.
                var retornoXML = transmissao.ConsultarNFSeRpsEnvio(docXml);

                ProcessaRetorno_NFSePorRPS(retornoXML, nfse, path_Arquivos);
                System.IO.File.Delete(pathNFSePorRPS);
            }
        }

        private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
        {
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

            XmlDocument docXml = new XmlDocument();
            docXml.LoadXml(xmlRetorno);

            // Status is reset before any check. If an exception is thrown below, the record stays
            // Processado_Com_Erro with empty info.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            nfse.SituacaoInfo = "";

            if (docXml.GetElementsByTagName("InfNfse").Count > 0)
            {
                var infNfse = XMLHelper.FindNode(docXml.ChildNodes, "InfNfse");
                if (infNfse != null)
                {
                    var identificacaoTomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
                    if (identificacaoTomador != null)
                    {
                        var tomadorCpfCnpj = XMLHelper.FindNode(identificacaoTomador.ChildNodes, "CpfCnpj");
                        if (tomadorCpfCnpj != null)
                        {
                            var cpfCnpjRetorno = string.Empty;

                            // Cnpj is read after Cpf, so when both are non-empty the Cnpj value is
                            // the one compared.
                            var cpf = XMLHelper.FindNode(tomadorCpfCnpj.ChildNodes, "Cpf");
                            if (cpf != null)
                            {
                                if (!string.IsNullOrEmpty(cpf.InnerText))
                                    cpfCnpjRetorno = cpf.InnerText;
                            }

                            var cnpj = XMLHelper.FindNode(tomadorCpfCnpj.ChildNodes, "Cnpj");
                            if (cnpj != null)
                            {
                                if (!string.IsNullOrEmpty(cnpj.InnerText))
                                    cpfCnpjRetorno = cnpj.InnerText;
                            }

                            if (!string.IsNullOrEmpty(cpfCnpjRetorno))
                            {
                                // The comparison is exact string equality. A returned document
                                // that differs from the record's customer in any character is
                                // treated as the RPS number already being used for another note.
                                if (!cpfCnpjRetorno.Equals(nfse.Cli_CPF_CNPJ))
                                    throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
                            }
                        }
                    }

                    var nnfse = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
                    // An empty Numero keeps the NFSe number already stored on the record.
                    if (!string.IsNullOrEmpty(nnfse))
                        nfse.NumeroNFSe = nnfse;
                }
                
                // Success is set whenever InfNfse was found by tag name, even if FindNode returned
                // null above.
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                nfse.RetornoXML = xmlRetorno;

                if (docXml.GetElementsByTagName("CodigoVerificacao").Count > 0)
                    nfse.Codigo_Verificacao = docXml.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

                if (docXml.GetElementsByTagName("OutrasInformacoes").Count > 0)
                {
                    string linkCompNFSe = docXml.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
                    // The link is appended only if it is not already there, so repeated queries do
                    // not duplicate it. For example, "Obs" with link L becomes "Obs L".
                    if (!nfse.MensagemAdicional.Contains(linkCompNFSe))
                        nfse.MensagemAdicional += string.Format(" {0}", linkCompNFSe);

                    nfse.OutrasInformacoes = linkCompNFSe;
                    nfse.LinkNfse = linkCompNFSe;
                }

                // The name uses NumeroNFSe, which may have just been updated from the reply.
                var arquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
                var pathNFSe = path_Arquivos.NFSe_Distribuicao + "\\" + arquivo;

                var nfseXML = string.Empty;
                if (docXml.GetElementsByTagName("Nfse").Count > 0)
                    nfseXML = docXml.GetElementsByTagName("Nfse").Item(0).OuterXml;

                if (!string.IsNullOrEmpty(nfseXML))
                {
                    // From here on docXml holds only the Nfse element, so the value lookups below
                    // read from that subtree. Without an Nfse element, they read from the whole
                    // reply.
                    docXml.LoadXml(nfseXML);
                    docXml.Save(pathNFSe);
                }

                if (docXml.GetElementsByTagName("Aliquota").Count > 0)
                {
                    // Only the first matching element is used for each value.
                    nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(docXml.GetElementsByTagName("Aliquota")[0].InnerText);
                }

                if (docXml.GetElementsByTagName("ValorIss").Count > 0)
                {
                    nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(docXml.GetElementsByTagName("ValorIss")[0].InnerText);
                }

                if (docXml.GetElementsByTagName("BaseCalculo").Count > 0)
                {
                    nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(docXml.GetElementsByTagName("BaseCalculo")[0].InnerText);
                }

                if (docXml.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
                {
                    nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(docXml.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
                }
            }
            else
            {
                // No InfNfse in the reply means no note was found. Situacao stays
                // Processado_Com_Erro as set above.
                throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!", nfse.NumeroNota, nfse.SerieRPS));
            }
        }

        private Serializacao.servico_nfse.ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
        {
            Serializacao.servico_nfse.ConsultarNfseRpsEnvio consultarNfseRpsEnv = new Serializacao.servico_nfse.ConsultarNfseRpsEnvio();

            Serializacao.servico_nfse.tcIdentificacaoPrestador identificacaoPrestador = consultarNfseRpsEnv.Prestador = new Serializacao.servico_nfse.tcIdentificacaoPrestador();
            var cnpj = nfse.Emi_CPF_CNPJ;

            if (nfse.tipopAmbiente == 2)
                cnpj = "04215111000176"; //CNPJ de Homologação

            var cpfCnpj = new Serializacao.servico_nfse.tcCpfCnpj()
            {
                ItemElementName = cnpj.Count() > 11 ? Serializacao.servico_nfse.ItemChoiceType.Cnpj : Serializacao.servico_nfse.ItemChoiceType.Cpf,
                Item = cnpj
            };

            identificacaoPrestador.CpfCnpj = cpfCnpj;
            identificacaoPrestador.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

            if (nfse.tipopAmbiente == 2)
                identificacaoPrestador.InscricaoMunicipal = "4/4040"; //Inscrição de Homologação

            Serializacao.servico_nfse.tcIdentificacaoRps identificacaoRps = consultarNfseRpsEnv.IdentificacaoRps = new Serializacao.servico_nfse.tcIdentificacaoRps();
            long nrps = 0;
            // A non-numeric RPS number is sent as "0". Numeric values lose leading zeros, for
            // example "00012" becomes "12".
            nrps = long.TryParse(nfse.NumeroRPS, out nrps) ? nrps : 0;
            identificacaoRps.Numero = nrps.ToString();
            identificacaoRps.Serie = nfse.SerieRPS;
            // TipoRPS must fit in the sbyte range, or Convert.ToSByte throws.
            identificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

            return consultarNfseRpsEnv;
        }
    }
}
