/*
 * Issues a note with the IPM layout. It validates the company login and TOM code, maps the
 * CAD_NFSe into the serializable NFSe object, writes it to an XML file and cleans that file. It
 * then optionally signs the file, posts it through Transmissao and interprets the reply.
 * GerarLote_IPM calls the Gerar_* helpers to fill each section. Transmitir_NFSe handles the file
 * and network steps, and ProcessarRetorno updates the note's status fields and, on success, saves
 * the sent XML to the distribution folder. The request file in NFSe_Lote is not deleted
 * afterwards.
 */
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using Jalritor.NFS_e.IPM_1_0.Serializacao;
using System.IO;
using System.Xml.Serialization;
using System.Xml;
using Jalritor.NFS_e.IPM_1_0;
using Evvavex.Util;
using System.Linq;

namespace Jalritor.NFS_e.IPM_1_0
{
    internal class TransmitirNFSe : Transmitir
    {
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        { }

        internal override void Transmitir_NFSe(CAD_NFSe nfse,
                                               X509Certificate2 certificado,
                                               Path_Arquivos path_Arquivos)
        {
            // Throws NFSeCustomException before any file is written if the credentials or TOM code
            // are missing.
            IPM_1_0.Serializacao.NFSe nfseLoteRPS = GerarLote_IPM(nfse);

            //Gerando Arquivo de Envio         
            string fileName_Envio = string.Format("nfse_lote_{0}_{1}.xml",
                                                  nfse.NumeroNota, nfse.CodEmpresas);

            string filePath_Envio = path_Arquivos.NFSe_Lote + @"\" + fileName_Envio;

            XmlSerializer serializeObj = new XmlSerializer(typeof(IPM_1_0.Serializacao.NFSe));

            // FileMode.Create overwrites any earlier lot file for the same note number and
            // company.
            Stream reader = new FileStream(filePath_Envio, System.IO.FileMode.Create);
            StreamWriter writer = new StreamWriter(reader, System.Text.Encoding.UTF8);
            serializeObj.Serialize(reader, nfseLoteRPS);
            reader.Close();

            //se o arquivo existir ele irá gerar o envio
            if (File.Exists(filePath_Envio))
            {
                XmlDocument docXml = new XmlDocument();
                // Unlike the query, whitespace is preserved, so the indentation written by the
                // serializer stays in the document that is signed and saved.
                docXml.PreserveWhitespace = true;
                docXml.Load(filePath_Envio);
                // Removes the xsd/xsi namespace declarations that XmlSerializer adds to the root
                // element.
                docXml.InnerXml = docXml.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
                docXml.InnerXml = docXml.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
               
                //Alterou para essa linha para que os caracteres especiais fossem alterados
                TextoHelper.SubstituiCaracteresHTML(docXml.ChildNodes[1].ChildNodes);

                //Assinar XML antes do envio
                if(_servicoNfse.AssinarXML)
                {
                    //Elementos que serão assinados
                    System.Collections.Generic.List<string> elementos = new System.Collections.Generic.List<string>
                    {
                        "nfse"
                    };

                    //Chama o método que faz a assinatura do XML
                    AssinarNFSe assinar = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps, null);
                    // Assinar returns the document that is saved and sent. Later it is also the
                    // copy stored for distribution, so the stored file matches what was posted.
                    docXml = assinar.Assinar(docXml, elementos, "id");
                }

                docXml.Save(filePath_Envio);

                Transmissao transmissao = new Transmissao(_servicoNfse, certificado);
                string xmlRetorno = transmissao.EnviarNFse(nfse.Emi_CodigoTOM, filePath_Envio);

                // The sent document is passed along so it can be archived under the NFSe number
                // once the reply confirms success.
                ProcessarRetorno(xmlRetorno, nfse, docXml);
            }
          
        }

        private void ProcessarRetorno(string xmlRetorno,
                                      CAD_NFSe nfse,                                     
                                      XmlDocument xmlEnvio)
        {
            // A reply with no XML declaration is treated as a plain-text error and stored as
            // SituacaoInfo unchanged.
            if (xmlRetorno.Contains("<?xml"))
            {
                try
                {
                    // Trims the reply from the position of the iso-8859-1 declaration, dropping
                    // anything before it. If TextoHelper.Substring throws, the exception is
                    // swallowed and the untrimmed reply is parsed.
                    xmlRetorno = TextoHelper.Substring(xmlRetorno, xmlRetorno.IndexOf("<?xml version='1.0' encoding='iso-8859-1'?>"));
                }
                catch
                {
                }
            }
            else
            {
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                nfse.SituacaoInfo = xmlRetorno;

                return;
            }

            XmlDocument XMLResposta = new XmlDocument();
            XMLResposta.LoadXml(xmlRetorno);

            // Unlike the query, this assumes at least one codigo element exists. A first code not
            // starting with "00001" means error.
            if (XMLResposta.GetElementsByTagName("codigo")[0].InnerText.Substring(0, 5) != "00001")
            {
                // All codigo texts are appended to SituacaoInfo, one per line, after any text it
                // already holds.
                int i = 0;
                foreach (XmlElement elem in XMLResposta.GetElementsByTagName("codigo"))
                {
                    if (i > 0)
                        nfse.SituacaoInfo += System.Environment.NewLine;
                    nfse.SituacaoInfo += elem.InnerText;
                    i += 1;
                }

                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            }
            else
            {
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                nfse.SituacaoInfo = "Processado com Sucesso";
                // The authenticity code is stored as the protocol so that ConsultasNFSe can later
                // query this note with it.
                nfse.NumeroProtocolo = XMLResposta.GetElementsByTagName("cod_verificador_autenticidade")[0].InnerText;
                nfse.Codigo_Verificacao = XMLResposta.GetElementsByTagName("cod_verificador_autenticidade")[0].InnerText;
                nfse.NumeroNFSe = XMLResposta.GetElementsByTagName("numero_nfse")[0].InnerText;
                nfse.DataRecebimento = ConversorHelper.Date(XMLResposta.GetElementsByTagName("data_nfse")[0].InnerText);

                //primeiramente será gerado o nome do arquivo antes da sua distribuição e dar a transmissão como sucesso
                string fileName_NFSe = string.Format("NFSe_{0}_{1}.xml",
                                                     nfse.NumeroNFSe, nfse.CodEmpresas);

                Path_Arquivos psFE = new Path_Arquivos(null, "");
                string path = string.Format(@"{0}\{1}", psFE.NFSe_Distribuicao, fileName_NFSe);

                // The distribution folder is created if needed, so the Save call below does not
                // fail on a missing directory.
                if (!Directory.Exists(psFE.NFSe_Distribuicao))
                    Directory.CreateDirectory(psFE.NFSe_Distribuicao);

                xmlEnvio.Save(path);
            }
        }
        
        private IPM_1_0.Serializacao.NFSe GerarLote_IPM(CAD_NFSe nfse)
        {
            //Validar a existência do Username e Password
            if (string.IsNullOrEmpty(nfse.UsernameNFSePrefeitura) || string.IsNullOrEmpty(nfse.PasswordNFSePrefeitura))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o Username e o Password no cadastro da empresa emissora da NFSe.");

            //Validar a existência do código TOM
            if (string.IsNullOrEmpty(nfse.Emi_CodigoTOM))
                throw new NFSeCustomException("Para a emissão da NFSe é necessário informar o código TOM no cadastro cidade da empresa emissora da NFSe.");

            IPM_1_0.Serializacao.NFSe notaFiscal = new IPM_1_0.Serializacao.NFSe();

            notaFiscal.nf = Gerar_NF(nfse);
            notaFiscal.prestador = Gerar_Prestador(nfse);
            notaFiscal.tomador = Gerar_Tomador(nfse);
            notaFiscal.itens = Gerar_Itens(nfse);
            notaFiscal.produtos = Gerar_Produtos(nfse);
            // The root id is fixed as "nota". Signing refers to the "id" attribute of the "nfse"
            // element.
            notaFiscal.id = "nota";

            return notaFiscal;
        }

        private NF Gerar_NF(CAD_NFSe nfse)
        {
            NF nf = new NF();
            // Each amount is rounded to two places and any dot becomes a comma. For example,
            // 150.75 formatted as "150.75" is sent as "150,75", whatever the current culture's
            // separator.
            nf.valor_total = ConversorHelper.Round(nfse.Valor_Total_Servicos, 2).ToString().Replace(".", ",");
            // Discount and RPS value are always sent as zero, whatever the note holds.
            nf.valor_desconto = "0,00";
            nf.valor_ir = ConversorHelper.Round(nfse.IRRF, 2).ToString().Replace(".", ",");
            nf.valor_inss = ConversorHelper.Round(nfse.INSS, 2).ToString().Replace(".", ",");
            nf.valor_contribuicao_social = ConversorHelper.Round(nfse.CSLL, 2).ToString().Replace(".", ",");
            nf.valor_rps = "0,00";
            nf.valor_pis = ConversorHelper.Round(nfse.PIS, 2).ToString().Replace(".", ",");
            nf.valor_cofins = ConversorHelper.Round(nfse.Cofins, 2).ToString().Replace(".", ",");
            nf.observacao = nfse.MensagemAdicional;

            return nf;
        }

        private Prestador Gerar_Prestador(CAD_NFSe nfse)
        {
            Prestador prestador = new Prestador();
            prestador.cidade = nfse.Emi_CodigoTOM;
            prestador.cpfcnpj = nfse.Emi_CPF_CNPJ;

            return prestador;
        }

        private Tomador Gerar_Tomador(CAD_NFSe nfse)
        {
            Tomador tomador = new Tomador();
            // Counts every character of the document string: more than 11 gives "J", otherwise
            // "F". A 14-digit CNPJ gives J and an 11-digit CPF gives F.
            tomador.tipo = nfse.Cli_CPF_CNPJ.Count() > 11 ? "J" : "F";
            tomador.cpfcnpj = nfse.Cli_CPF_CNPJ;
            tomador.ie = ""; //Inscrição estadual            
            // Name is cut to 100 characters, complement to 50 and neighbourhood to 30. Longer
            // values lose their tail silently.
            tomador.nome_razao_social = nfse.Cli_RazaoSocial.Length > 100 ? nfse.Cli_RazaoSocial.Substring(0, 100) : nfse.Cli_RazaoSocial;
            tomador.sobrenome_nome_fantasia = ""; //opcional
            tomador.logradouro = nfse.Cli_Logradouro;
            // When several e-mails are separated by semicolons, only the first is sent. For
            // example, "first;second" becomes "first". An empty e-mail leaves the field unset.
            if (!string.IsNullOrEmpty(nfse.Cli_email))
            {
                tomador.email = nfse.Cli_email;
                if (nfse.Cli_email.Contains(";"))
                {
                    tomador.email = nfse.Cli_email.Split(';')[0];
                }
            }

            tomador.complemento = nfse.Cli_Complemento.Length > 50 ? nfse.Cli_Complemento.Substring(0, 50) : nfse.Cli_Complemento;
            tomador.ponto_referencia = ""; //opcional
            tomador.numero_residencia = nfse.Cli_Numero;
            tomador.bairro = nfse.Cli_Bairro.Length > 30 ? nfse.Cli_Bairro.Substring(0, 30) : nfse.Cli_Bairro;
            tomador.cidade = nfse.Cli_CodigoTOM;
            tomador.cep = nfse.Cli_CEP;
            tomador.ddd_fone_comercial = ""; //opcional
            tomador.fone_comercial = ""; //opcional
            tomador.ddd_fone_residencial = ""; //opcional
            tomador.fone_residencial = ""; //opcional
            tomador.ddd_fax = ""; //opcional
            tomador.fone_fax = ""; //opcional

            return tomador;
        }

        /// <summary>
        /// Builds one Itens entry per CAD_NFSeItem. Rate, deduction, service code and place of
        /// service come from the note, and only description, values and quantities come from the
        /// item.
        /// </summary>
        private System.Collections.Generic.List<Itens> Gerar_Itens(CAD_NFSe nfse)
        {
            Itens item;
            System.Collections.Generic.List<Itens> itens = new System.Collections.Generic.List<Itens>();
            
            foreach (CAD_NFSeItem detalhe in nfse.ItensNota)
            {
                item = new Itens();

                // IncidenciaISSQN is upper-cased here, so "d" or "D" selects the provider's TOM
                // code. Any other value selects the customer's.
                item.codigo_local_prestacao_servico = nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_CodigoTOM : nfse.Cli_CodigoTOM;
                // Descriptions longer than 1000 characters are truncated.
                item.descritivo = detalhe.DescricaoItem.Length > 1000 ? detalhe.DescricaoItem.Substring(0, 1000) : detalhe.DescricaoItem;
                item.aliquota_item_lista_servico = ConversorHelper.Round(nfse.AliquotaISS, 2).ToString().Replace(".", ",");
                item.situacao_tributaria = nfse.Emi_NaturezaOperacao;
                item.valor_tributavel = ConversorHelper.Round(detalhe.ValorServico, 2).ToString().Replace(".", ",");

                // For this one IBGE code, the note-level Outras_Deducoes is placed on every item.
                // All other municipalities get "0,00".
                if (nfse.Emi_Cod_MunicipioIBGE == 4313706)
                {
                    item.valor_deducao = ConversorHelper.Round(nfse.Outras_Deducoes, 2).ToString().Replace(".", ",");
                }
                else
                {                    
                    item.valor_deducao = "0,00";
                }

                item.valor_issrf = ConversorHelper.Round(detalhe.ValorIssqnRetido, 2).ToString().Replace(".", ",");
                // This comparison is case-sensitive, unlike the one for
                // codigo_local_prestacao_servico, so a lowercase "d" gives "N" here.
                item.tributa_municipio_prestador = nfse.IncidenciaISSQN == "D" ? "S" : "N";

                System.Collections.Generic.List<string> lstCidadesPontos = new System.Collections.Generic.List<string> { { "4211801" }, { "4219309" } };
                // For the two listed IBGE codes, dots are stripped from the service code. For
                // example, "01.07" becomes "0107".
                if (lstCidadesPontos.Contains(nfse.Emi_Cod_MunicipioIBGE.ToString()))
                {
                    item.codigo_item_lista_servico = nfse.Cod_Servico.Replace(".", ""); //não aceita pontos(.) no codigo do serviço
                }
                else
                {
                    item.codigo_item_lista_servico = nfse.Cod_Servico;
                }

                // Unit code "2", quantity and unit price are sent only for this IBGE code.
                // Elsewhere the three fields are empty strings.
                if (nfse.Emi_Cod_MunicipioIBGE == ConversorHelper.Int(4211801m))
                {
                    item.unidade_codigo = "2";
                    item.unidade_quantidade = ConversorHelper.Round(detalhe.Quantidade, 2).ToString().Replace(".", ",");
                    item.unidade_valor_unitario = ConversorHelper.Round(detalhe.ValorUnitario, 2).ToString().Replace(".", ",");
                }
                else
                {
                    item.unidade_codigo = "";
                    item.unidade_quantidade = "";
                    item.unidade_valor_unitario = "";
                }

                itens.Add(item);
            }

            return itens;
        }

        /// <summary>
        /// Returns an empty Produtos object, so the products section carries no entries.
        /// </summary>
        private Produtos Gerar_Produtos(CAD_NFSe nfse)
        {
            return new Produtos();
        }

    }
}
