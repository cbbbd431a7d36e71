/*
 * Cancels an issued service invoice through the IPM layout. A cancellation document is built from
 * the invoice record and written to the cancellation folder. It is then re-saved through
 * XmlDocument and sent by Transmissao with the issuer's TOM city code. The reply decides whether
 * the record becomes Cancelado or Processado_Com_Erro, filling either the protocol and date or the
 * returned codes.
 */
namespace Jalritor.NFS_e.IPM_1_0
{
    using Jalritor.NFS_e.Entidade;
    using Jalritor.NFS_e.IPM_1_0.Serializacao;
    using System.IO;
    using System.Xml;
    using System.Xml.Serialization;
    using Evvavex.Util;
    using System;

    internal class CancelarNFSe : Cancelar
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe)
            : base(servicoNFSe)
        {
        }

        internal override void Cancelar_NFSe(CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {

            Serializacao.NFSe lote = GerarLote_IPM(nfse, _servicoNfse);

            // The file name uses NumeroNota and CodEmpresas; for example, note 15 of company 3
            // gives cancelamento_nfse_15_3.xml, and FileMode.Create overwrites an earlier attempt.
            string nomeArquivo = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            string arquivo = path_Arquivos.NFSe_Cancelamento + @"\" + nomeArquivo;

            //criação de stream de escrita em arquivo
            XmlSerializer ser = new XmlSerializer(typeof(Serializacao.NFSe));
            Stream s = new FileStream(arquivo, FileMode.Create);
            StreamWriter sw = new StreamWriter(s, System.Text.Encoding.UTF8);


            ser.Serialize(s, lote);
            s.Close();

            // Transmission and reply handling happen only when the serialized file is on disk.
            if (File.Exists(arquivo))
            {
                XmlDocument x = new XmlDocument();
                x.PreserveWhitespace = false;
                // Loading with PreserveWhitespace off drops whitespace-only nodes before the file
                // is saved again and sent.
                x.Load(arquivo);
                x.Save(arquivo);

                Transmissao myTransmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = myTransmissao.Cancelar(nfse.Emi_CodigoTOM, arquivo);

                ProcessarRetorno(xmlRetorno, nfse);
            }

        }
        private void ProcessarRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            XmlDocument xRetorno = new XmlDocument();
            xRetorno.LoadXml(xmlRetorno.Replace(" <", "<"));
            // Only the first codigo element decides success, and it must hold at least five
            // characters or Substring throws.
            if (xRetorno.GetElementsByTagName("codigo")[0].InnerText.Substring(0, 5) != "00001")
            {

                int num = 0;
                foreach (XmlElement mono in xRetorno.GetElementsByTagName("codigo"))
                {
                    // The counter puts a newline between codes, not before the first, so codes A
                    // and B append "A", newline, "B" to any existing SituacaoInfo.
                    if (num > 0)
                        nfse.SituacaoInfo += System.Environment.NewLine;
                    nfse.SituacaoInfo += mono.InnerText;
                    num++;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;


            }
            else
            {
                nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                nfse.ProtocoloCancelamento = xRetorno.GetElementsByTagName("cod_verificador_autenticidade")[0].InnerText;
                nfse.DataCancelamento = ConversorHelper.Date(xRetorno.GetElementsByTagName("data_nfse")[0].InnerText);

            }


        }


        private Serializacao.NFSe GerarLote_IPM(CAD_NFSe nfse, SIS_ServicoNFSe servicodNFSe)
        {
            Serializacao.NFSe ret = new Serializacao.NFSe();

            ret.nf = Gerar_NF(nfse);

            ret.prestador = Gerar_Prestador(nfse);



            return ret;

        }
        private NF Gerar_NF(CAD_NFSe nfse)
        {
            NF ret = new NF();
            ret.numero = nfse.NumeroNFSe;

            // The invoice number is NumeroNFSe, while the file name uses NumeroNota.
            ret.situacao = "C";
            ret.observacao = nfse.MotivoCancelamento;
            // Only these two IBGE municipality codes get series "1"; for others serie_nfse stays
            // unset.
            if (nfse.Emi_Cod_MunicipioIBGE == 4303103 || nfse.Emi_Cod_MunicipioIBGE == 4211801)
            {
                ret.serie_nfse = "1";
            }
            return ret;
        }

        private Prestador Gerar_Prestador(CAD_NFSe nfse)
        {

            Prestador ret = new Prestador();

            ret.cidade = nfse.Emi_CodigoTOM;
            ret.cpfcnpj = nfse.Emi_CPF_CNPJ;
            return ret;


        }


    }
}
