/*
 * Builds a batch holding one RPS from a CAD_NFSe record, writes it to an XML file, signs it, sends
 * it and updates the record from the web service response. Transmitir_NFSe calls GeraLote, which
 * creates the root object and fills it through Gerar_tcLoteRps, Gerar_Lista_tcRps, Gerar_Servico,
 * Gerar_Prestador and Gerar_Tomador in that order. The last three need the
 * InfDeclaracaoPrestacaoServico node that the list step returns. The saved file is reloaded,
 * signed on that node, saved over itself and transmitted; ProcessaRetorno then writes protocol,
 * receipt date, status and messages into the same nfse object. ConsultaNFSe queries run afterwards
 * depending on the status and verification code left on that object.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Tecnos_1_0.Serializacao.EnviarLoteRpsSincronoEnvio;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using System.IO;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.NFS_e.Tecnos_1_0
{
    /// <summary>
    /// Its only non-private entry point is the Transmitir_NFSe override; every other method here is
    /// a private helper that builds the batch or reads the response.
    /// </summary>
    class TransmitirNFSe : Transmitir
    {
        /// <summary>
        /// _servicoNfse, used when creating Transmissao, is not declared in this class and is read
        /// from the base.
        /// </summary>
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse)
            : base(servicoNfse)
        { }

        /// <summary>
        /// Metodo que transmite NFSe
        /// </summary>
        /// <param name="nfse">CAD_NFSe</param>
        /// <param name="certificado">Certificado</param>
        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            //Gera XML do lote de RPS a serem transmitidos
            Serializacao.EnviarLoteRpsSincronoEnvio.EnviarLoteRpsSincronoEnvio ptcLoteEnvio = GeraLote(nfse);

            //Serializacao dos dados para gerar o XML
            string NomeArquivo = string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The path uses a backslash separator; for note 123 of company 5 the file is
            // nfse_lote_123_5.xml inside the NFSe_Lote folder.
            string CaminhoArq = path_Arquivos.NFSe_Lote + @"\" + NomeArquivo;

            // The serializer is built for the root batch type, so the whole object tree from
            // GeraLote is written in one call.
            XmlSerializer x = new XmlSerializer(typeof(Serializacao.EnviarLoteRpsSincronoEnvio.EnviarLoteRpsSincronoEnvio));

            // FileMode.Create truncates an existing file, so sending the same note and company
            // again replaces the earlier batch file.
            Stream f = new FileStream(CaminhoArq, FileMode.Create);
            StreamWriter Textwriter = new StreamWriter(f, Encoding.UTF8);
            x.Serialize(f, ptcLoteEnvio);
            // Closing releases the file handle so doc.Load can reopen the path and SignedDoc.Save
            // can overwrite it.
            f.Close();

            //Transmite o NFSe
            if (File.Exists(CaminhoArq))
            {
                //Abre o arquivo e assina digitalmente
                XmlDocument doc = new XmlDocument();
                // Whitespace between elements is dropped on load, so the signature is computed
                // over the compact node tree, not over the serializer's indentation.
                doc.PreserveWhitespace = false;
                doc.Load(CaminhoArq);

                // Index 0 holds the XML declaration written by the serializer, so index 1 is the
                // root element; the helper runs on its children before signing, and any text it
                // changes is covered by the signature.
                Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);

                // The signature targets the element whose Id was set to "R" plus the RPS number in
                // Gerar_Lista_tcRps.
                List<string> tagToId = new List<string> { "InfDeclaracaoPrestacaoServico" };
                // After this save, the file on disk holds the signed document, which is the exact
                // content transmitted next.
                XmlDocument SignedDoc = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_enviar_lote_rps).Assinar(doc, tagToId);
                SignedDoc.Save(CaminhoArq);

                //transmite NFS-e
                Transmissao transNfse = new Transmissao(_servicoNfse, certificado); 
                // The call returns the raw response text; ProcessaRetorno cleans it and parses it
                // before reading any field.
                string xmlRetorno = transNfse.EnviarLoteRpsEnvio(SignedDoc);

                //ProcessaRetorno
                ProcessaRetorno(xmlRetorno, nfse, certificado);

                //Se não houve inconformidade e ainda não tem código de verificação, consulta a situação do lote
                if (nfse.Situacao != TipoSituacaoNFSe.Inconformidade && string.IsNullOrEmpty(nfse.Codigo_Verificacao))
                {
                    // This also runs after E92 leaves the note Aguardando, and after the
                    // E10/E010/A0000 path if that RPS query still left no verification code. If
                    // the batch file does not exist, the method returns without sending anything
                    // and without changing the status.
                    new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_situacao_lote_rps);
                }
            }
        }

        /// <summary>
        /// Processa o retorno do WebService
        /// </summary>
        /// <param name="xmlRetorno">XML de retorno</param>
        /// <param name="nfse">NFSe Dados</param>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado) 
        {
            ///trata possíveis caracteres especiais no xml
            xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);
            
            //ler o xml            
            XmlDocument xml = new XmlDocument();
            // LoadXml throws an XmlException if the cleaned response is still not well-formed XML.
            xml.LoadXml(xmlRetorno);

            ///salva o arquivo de retorno
            ArquivosHelper.SalvaArquivoRetornoTransmissao(xml, nfse);

            // verifica se processou
            if (xml.GetElementsByTagName("Protocolo").Count > 0) 
            {
                // Only the first Protocolo element is used, even if the response holds more than
                // one.
                nfse.NumeroProtocolo = xml.GetElementsByTagName("Protocolo")[0].InnerText;
            }
            // Convert.ToDateTime parses with the current culture, so the receipt date format must
            // match the machine's settings.
            if (xml.GetElementsByTagName("DataRecebimento").Count > 0)
                nfse.DataRecebimento = Convert.ToDateTime(xml.GetElementsByTagName("DataRecebimento")[0].InnerText);
            // Success is the default, so a response without any Codigo element counts as
            // processed.
            nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            
            // Any Codigo element, in any part of the response, marks the note as Inconformidade
            // before the special codes below are checked.
            if (xml.GetElementsByTagName("Codigo").Count > 0)
            {
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
                string Codigo = string.Empty;
                string Mensagem = string.Empty;
                string Correcao = string.Empty;

                // The count is read once; each pass queries the tag lists again and takes the i-th
                // element of each.
                for (int i = 0, ncount = xml.GetElementsByTagName("Codigo").Count; i < ncount; i++)
                {
                    Codigo = xml.GetElementsByTagName("Codigo")[i].InnerText;
                    // Code and message are paired by position: the i-th Codigo goes with the i-th
                    // Mensagem in document order.
                    Mensagem = xml.GetElementsByTagName("Mensagem")[i].InnerText;
                    Correcao = string.Empty;

                    // Correcao is optional. With two codes and one Correcao, the first entry gets
                    // that text and the second gets an empty correction.
                    if (xml.GetElementsByTagName("Correcao").Count > i)
                        Correcao = xml.GetElementsByTagName("Correcao")[i].InnerText;

                    // SituacaoInfo is appended to, so text it already held stays in front of the
                    // first entry; later entries each start on a new line.
                    if (i > 0)
                        nfse.SituacaoInfo += Environment.NewLine;

                    // Example entry: "Erro:E1 | Mensagem:texto | Correção:" when no correction
                    // exists for that position.
                    nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", Codigo, Mensagem, Correcao);
                }

                //Se o erro for um código de RPS, significa que um RPS foi gerado e esta aguardando ser convertido em NFSe.
                if (Codigo.Equals("E92"))
                {
                    nfse.Situacao = TipoSituacaoNFSe.Aguardando;
                    // The accumulated error text is replaced rather than appended to.
                    nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
                }

                //Processado com sucesso! Mas este rps já foi utilizado 
                if (Codigo.Equals("E10") || Codigo.Equals("E010") || Codigo.Equals("A0000")
                    || xmlRetorno.Contains("RPS " + nfse.NumeroNota + " já está sendo utilizado na Nota Fiscal"))
                {
                    // This also overwrites an E92 result set just above, because both checks run
                    // one after the other.
                    nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;

                    //consulta na prefeitura e atualiza os dados
                    ConsultaNFSe consultaNFSe = new ConsultaNFSe();
                    // The query by RPS reloads the issued note's data into nfse, which can fill
                    // Codigo_Verificacao before the check in Transmitir_NFSe.
                    consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
                }
            }
        }

        /// <summary>
        /// Gerar_tcLoteRps must run first because it creates LoteRps, which Gerar_Lista_tcRps hangs
        /// the list under; the service, provider and customer steps fill the node that step
        /// returns.
        /// </summary>
        private Serializacao.EnviarLoteRpsSincronoEnvio.EnviarLoteRpsSincronoEnvio GeraLote(CAD_NFSe nfse)
        {
            Serializacao.EnviarLoteRpsSincronoEnvio.EnviarLoteRpsSincronoEnvio enviarLoteRps = new Serializacao.EnviarLoteRpsSincronoEnvio.EnviarLoteRpsSincronoEnvio();

            var LoteRps = Gerar_tcLoteRps(enviarLoteRps, nfse);
            // The returned object is the InfDeclaracaoPrestacaoServico node, not a service node,
            // despite the variable's name.
            var Servico = Gerar_Lista_tcRps(LoteRps, nfse);

            Gerar_Servico(Servico, nfse);
            Gerar_Prestador(Servico, nfse);
            Gerar_Tomador(Servico, nfse);

            return enviarLoteRps;
        }

        /// <summary>
        /// Carrega a informacao do tipo tcLoteRps no objeto EnviarLoteRpsSincronoEnvio
        /// </summary>
        /// <param name="enviarLoteRps"></param>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private EnviarLoteRpsSincronoEnvioLoteRps Gerar_tcLoteRps(Serializacao.EnviarLoteRpsSincronoEnvio.EnviarLoteRpsSincronoEnvio enviarLoteRps, CAD_NFSe nfse)
        {
            // A new LoteRps replaces any batch already attached to the root object.
            enviarLoteRps.LoteRps = new EnviarLoteRpsSincronoEnvioLoteRps();

            string NumeroNota = nfse.NumeroNota;
            // Convert.ToUInt64 throws for a note number that is not numeric or negative. For note
            // 123 the Id is "L123".
            ulong id = Convert.ToUInt64(NumeroNota);

            enviarLoteRps.LoteRps.Id = string.Format("L{0}", id);
            // The decimal constructor takes the low 32 bits 2001 with scale 2, which gives the
            // version value 20.01.
            enviarLoteRps.LoteRps.versao = new decimal(2001,0,0,false,2);
            // The note number serves as both the batch number and the numeric part of the batch
            // Id.
            enviarLoteRps.LoteRps.NumeroLote = id;

            EnviarLoteRpsSincronoEnvioLoteRpsCpfCnpj CpfCnpj = new EnviarLoteRpsSincronoEnvioLoteRpsCpfCnpj();
            // Convert.ToUInt64 throws for a CNPJ that holds separators such as dots, slashes or
            // hyphens, so the field must contain digits only.
            CpfCnpj.Cnpj = Convert.ToUInt64(nfse.Emi_CPF_CNPJ);
            
            enviarLoteRps.LoteRps.CpfCnpj = CpfCnpj;

            ulong InscricaoMunicipal = 0;
            // An empty or non-numeric municipal registration becomes 0 instead of throwing.
            InscricaoMunicipal = ulong.TryParse(nfse.Emi_Inscricao_Municipal, out InscricaoMunicipal) ? InscricaoMunicipal : 0;

            enviarLoteRps.LoteRps.InscricaoMunicipal = InscricaoMunicipal;
            // The count is fixed at 1, which matches the single Rps object created in
            // Gerar_Lista_tcRps.
            enviarLoteRps.LoteRps.QuantidadeRps = 1;

            return enviarLoteRps.LoteRps;
        }

        /// <summary>
        /// Carrega a informacao do tipo tcLoteRpsListaRps no objeto EnviarLoteRpsSincronoEnvio.LoteRps
        /// </summary>
        /// <param name="loteRps"></param>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(EnviarLoteRpsSincronoEnvioLoteRps loteRps, CAD_NFSe nfse)
        {
            // The RPS number gives the Id "R" plus the number, e.g. RPS 45 gives "R45", and this
            // Id is what AssinarNFSe signs.
            int NumeroRPS = Evvavex.Util.ConversorHelper.Int(nfse.NumeroRPS);

            var ListaRps = loteRps.ListaRps = new EnviarLoteRpsSincronoEnvioLoteRpsListaRps();
            EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRps Rps = ListaRps.Rps = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRps();
            var DeclaracaoPrestacao = Rps.tcDeclaracaoPrestacaoServico = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServico();

            var InfRps = DeclaracaoPrestacao.InfDeclaracaoPrestacaoServico = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServico();
            InfRps.Id = string.Format("R{0}", NumeroRPS.ToString());
            
            var LoteRpsIn = InfRps.Rps = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoRps();

            string SerieRPS = nfse.SerieRPS;
            // TipoRPS is turned into text and parsed again; if parsing fails, type 1 is used.
            int tiporps = 1; tiporps = int.TryParse(nfse.TipoRPS.ToString(), out tiporps) ? tiporps : 1;
            
            LoteRpsIn.IdentificacaoRps = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoRpsIdentificacaoRps 
                                                 {Numero = Convert.ToUInt64(NumeroRPS),
                                                   Serie = SerieRPS, 
                                                   Tipo = Evvavex.Util.ConversorHelper.Byte(tiporps)};
            
            ///Gerando um novo RPS, para então ser convertido em NFSe
            nfse.NumeroRPS = NumeroRPS.ToString();
            // The local clock at build time is the issue date, and it is also reused as
            // Competencia below.
            LoteRpsIn.DataEmissao = DateTime.Now;

            // An empty nature code stops the build with NFSeCustomException; a non-empty value
            // that is not numeric falls back to 1.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao)) throw new NFSeCustomException("Código da Natureza de Operação não informada.");
            int Emi_NaturezaOperacao = 1; Emi_NaturezaOperacao = int.TryParse(nfse.Emi_NaturezaOperacao, out Emi_NaturezaOperacao) ? Emi_NaturezaOperacao : 1;
            // Convert.ToSByte throws an OverflowException for values outside -128..127.
            LoteRpsIn.NaturezaOperacao = Convert.ToSByte(Emi_NaturezaOperacao);

            // If the Simples Nacional flag cannot be parsed, 2 is used.
            int Emi_OptanteSimplesNacional = 2; Emi_OptanteSimplesNacional = int.TryParse(nfse.Emi_OptanteSimplesNacional, out Emi_OptanteSimplesNacional) ? Emi_OptanteSimplesNacional : 2;
            LoteRpsIn.OptanteSimplesNacional = Convert.ToSByte(Emi_OptanteSimplesNacional);
            
            InfRps.IncentivoFiscal = Evvavex.Util.ConversorHelper.Byte(nfse.Emi_IncentivoFiscal);
            // The same nature value is written both on the Rps node and on
            // InfDeclaracaoPrestacaoServico.
            InfRps.NaturezaOperacao = Evvavex.Util.ConversorHelper.Byte(Emi_NaturezaOperacao);
            LoteRpsIn.IncentivadorCultural = 2;

            // If the regime cannot be parsed, 2 is used; Convert.ToByte on the next line throws
            // for values outside 0..255.
            int Emi_RegimeEspecialTributacao = 0; Emi_RegimeEspecialTributacao = int.TryParse(nfse.Emi_RegimeEspecialTributacao, out Emi_RegimeEspecialTributacao) ? Emi_RegimeEspecialTributacao : 2;
            InfRps.RegimeEspecialTributacao = Convert.ToByte(Emi_RegimeEspecialTributacao);
            InfRps.Rps.Status = 1;
            InfRps.Competencia = LoteRpsIn.DataEmissao;
            InfRps.OutrasInformacoes = nfse.MensagemAdicional;
            // The three payment fields below are all derived from the same invoice list, each
            // grouping it again by payment type.
            InfRps.FormaPagamento = RetornaFormaPagamento(nfse.Fatura);
            InfRps.NumeroParcelas = RetornaParcelasFormaPagamento(nfse.Fatura);
            InfRps.Parcelamento = RetornaParcelamentos(nfse.Fatura);
            
            return InfRps;
        }

        /// <summary>
        /// Retorna Descrição do Forma de Pagamento
        /// </summary>
        /// <param name="fatura"></param>
        /// <returns></returns>
        private byte RetornaFormaPagamento(IList<CAD_NFSeFatura> fatura)
        {
            // Worked results: a single type 3 with TipoCartao 0 gives 5 and any other TipoCartao
            // gives 4; a single type 4 or 5 gives 3; types 4 and 5 together give 3; types 4 and 1
            // together give 0; a single type 1 stays 1; an empty list gives 0.
            byte ret = 0;
            byte FormaCartao = 0;

            // Grouping on both type and card kind means two invoices of type 3 with different card
            // kinds form two groups and go through the multi-group branch.
            var _lstformapagamento = fatura.GroupBy(g => new {g.TipoFormaPagamento, g.TipoCartao}).Select(x => new {x.Key.TipoFormaPagamento, x.Key.TipoCartao}).ToList();

            if (_lstformapagamento.Count > 0)
            {
                if (_lstformapagamento.Count == 1)
                {
                    var FormaPagamento = _lstformapagamento.SingleOrDefault();
                    ret = Evvavex.Util.ConversorHelper.Byte(FormaPagamento.TipoFormaPagamento);
                    if (ret == 3) // Cartão
                    {
                        //Tipo do cartão
                        if (FormaPagamento.TipoCartao == 0) FormaCartao = 5; else FormaCartao = 4;
                    }
                }
                else
                {
                    // Apenas cartão pode ser multifatura
                    ret = 4; // Cartão 
                    // Any group outside types 4 and 5 turns the whole multi-group result into 0.
                    if (_lstformapagamento.Where(x => x.TipoFormaPagamento != 4 && x.TipoFormaPagamento != 5).Count() > 0) //Se a forma de pagamento for diferente de cartão de crédito ou débito joga como outros
                        ret = 0;
                }
            }
            // The switch runs for both branches, so a multi-group result of 4 is turned into 3
            // here.
            switch (ret)
            {
                case 3: //Á Vista
                    ret = FormaCartao;
                    break;

                case 4: //Cartão Credito Débito, o que vai determinar qual é o certo é : "Tipo de Cartão"
                case 5: //Cartão Credito Débito, o que vai determinar qual é o certo é : "Tipo de Cartão"
                    ret = 3;
                    break;
            }
            return ret;
        }

        /// <summary>
        /// Retorna a quantidade de parcelas da forma de pagamento selecionada
        /// </summary>
        /// <param name="fatura"></param>
        /// <returns></returns>
        private byte RetornaParcelasFormaPagamento(IList<CAD_NFSeFatura> fatura)
        {
            // Worked results: three invoices all of type 4 give 3; types 4 and 1 mixed give 0; an
            // empty list gives 0.
            byte ret = 0;

            var _lstformapagamento = fatura.GroupBy(g => new { g.TipoFormaPagamento }).Select(x => new { x.Key.TipoFormaPagamento }).ToList();
            if (_lstformapagamento.Count > 0)
            {
                // The installment count comes from every invoice row, not from the number of
                // groups, so two type-5 invoices give 2.
                if (_lstformapagamento.Where(x => x.TipoFormaPagamento != 4 && x.TipoFormaPagamento != 5).Count() > 0) //Caso não contenha numero de parcelas para formas de pagamento diferentes de cartão de crédito ou débito
                    ret = 0;
                else
                    ret = Evvavex.Util.ConversorHelper.Byte(fatura.Count());
            }
            return ret;
        }

        /// <summary>
        /// Retorna valores dos parcelamentos
        /// </summary>
        /// <param name="fatura"></param>
        /// <returns></returns>
        private EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoParcelamento RetornaParcelamentos(IList<CAD_NFSeFatura> fatura)
        {
            var Parcelamento = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoParcelamento();
            EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoParcelamentoTcParcelas p;

            var Lst_Parcelas = new List<EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoParcelamentoTcParcelas>();

            //Se for cartão de crédito ou débito e for igual a forma de pagamento selecionada, capta o número de parcelas e os valores.
            var _lstformapagamento = fatura.GroupBy(g => new { g.TipoFormaPagamento }).Select(x => new { x.Key.TipoFormaPagamento }).ToList();
            if (_lstformapagamento.Count > 0)
            {
                // Installments are listed only when every invoice is of type 4 or 5; one invoice
                // of any other type leaves the list empty.
                if (_lstformapagamento.Where(x => x.TipoFormaPagamento != 4 && x.TipoFormaPagamento != 5).Count() == 0 && _lstformapagamento.Where(x => x.TipoFormaPagamento == 4 || x.TipoFormaPagamento == 5).Count() > 0)
                {
                    foreach (var item in fatura)
                    {
                        p = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoParcelamentoTcParcelas();
                        p.Numero = item.Sequencia;
                        // Each value is rounded to two decimal places by the helper before it is
                        // placed in the installment.
                        p.Valor = Evvavex.Util.ConversorHelper.Round(item.Valor, 2);
                        p.DataVencimento = item.Data;
                        Lst_Parcelas.Add(p);
                    }
                }
            }
            // When no invoice qualifies, Parcelas is an empty array, not null.
            Parcelamento.Parcelas = Lst_Parcelas.ToArray();

            return Parcelamento;
        }


        /// <summary>
        /// Carrega a informacao do tipo Servico No objeto LoteRps
        /// </summary>
        /// <param name="loteRps"></param>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoServico Gerar_Servico(EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse)
        {
            var DadosServico = infRps.Servico = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoServico();

            var tcDados = DadosServico.tcDadosServico = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoServicoTcDadosServico();

            var Valores = tcDados.Valores = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoServicoTcDadosServicoValores();
            Valores.ValorServicos = nfse.Valor_Total_Servicos;
            Valores.ValorDeducoes = nfse.Outras_Deducoes;
            Valores.ValorPis = nfse.PIS;
            Valores.ValorCofins = nfse.Cofins;
            Valores.ValorInss = nfse.INSS;
            Valores.ValorIr = nfse.IRRF;
            Valores.ValorCsll = nfse.CSLL;
            Valores.ValorIss = nfse.ISSQN;
            Valores.OutrasRetencoes = nfse.Outras_Retencoes;
            // A negative rate is sent as 0; positive rates pass through unchanged.
            Valores.Aliquota = nfse.AliquotaISS > 0 ? nfse.AliquotaISS : 0;
            Valores.DescontoIncondicionado = nfse.Desconto_Incondicional;
            // The conditional discount is always sent as zero, whatever the record holds.
            Valores.DescontoCondicionado = 0;

            //Depende de serviço de arapongas e Pontal do Paraná do seguinte modo:
            //"Validações Referentes ao item 2 lógico – se ValorISS > 0 informar S, se igual a zero N
            //"Validações Referentes ao item 3 lógico – se ValorISS > 0 informar 2, se igual a zero 1"

            tcDados.IssRetido = nfse.ISSQN_Retido > decimal.Zero ? System.Convert.ToByte(1) : System.Convert.ToByte(2);
            // The two codes mirror each other: a retained ISS of 10.00 gives IssRetido 1 and
            // ResponsavelRetencao 2, while zero gives 2 and 1.
            tcDados.ResponsavelRetencao = nfse.ISSQN_Retido > 0 ? System.Convert.ToByte(2) : System.Convert.ToByte(1);

            // A code such as "14.01" is passed to the helper as "14,01", with a comma as the
            // decimal separator.
            tcDados.ItemListaServico = Evvavex.Util.ConversorHelper.Decimal(nfse.Cod_Servico.Replace('.', ','));

            int CodCNAE = 0;
            // The CNAE is set only when it parses and is positive; otherwise CodigoCnae keeps its
            // default and the XML is built without a value filled from the record.
            if (int.TryParse(nfse.Emi_CNAE, out CodCNAE))
            {
                if (CodCNAE > 0)
                {
                    tcDados.CodigoCnae = Convert.ToUInt64(CodCNAE);
                }
            }
            if (!string.IsNullOrEmpty(nfse.Cod_TributacaoMunicipio))
            {
                // A tax code that is not empty but holds non-digits makes Convert.ToUInt64 throw.
                tcDados.CodigoTributacaoMunicipio = Convert.ToUInt64(nfse.Cod_TributacaoMunicipio);
            }

            tcDados.CodigoPais = 1058;
            // Incidence "D", in any letter case, uses the issuer's IBGE municipality; any other
            // value uses the incidence city code. The same choice feeds MunicipioIncidencia below.
            tcDados.CodigoMunicipio = Convert.ToUInt64((nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN));    
            tcDados.MunicipioIncidencia = Convert.ToUInt64((nfse.IncidenciaISSQN.ToUpper() == "D" ? nfse.Emi_Cod_MunicipioIBGE : nfse.CodCidadeIBGEIncidenciaISSQN)); 

            tcDados.Discriminacao = MontarDescricaoProdutosHelper.MontaDescricao(nfse, false);

            // This repeats the empty check and the fallback to 1 used in Gerar_Lista_tcRps, and
            // ExigibilidadeISS receives that nature value.
            if (string.IsNullOrEmpty(nfse.Emi_NaturezaOperacao)) throw new NFSeCustomException("Código da Natureza de Operação não informada.");
            int Emi_NaturezaOperacao = 1; Emi_NaturezaOperacao = int.TryParse(nfse.Emi_NaturezaOperacao, out Emi_NaturezaOperacao) ? Emi_NaturezaOperacao : 1;

            tcDados.ExigibilidadeISS = Convert.ToByte(Emi_NaturezaOperacao);

            return DadosServico;
        }

        /// <summary>
        /// Carrega a informacao do tipo DadosPrestador no objeto LoteRps
        /// </summary>
        /// <param name="loteRps"></param>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoPrestador Gerar_Prestador(EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse)
        {
            var DadosPrestador = infRps.Prestador = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoPrestador();

            //Cpf, Cnpj
            var CpfCnpj = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoPrestadorCpfCnpj();
            // The provider CNPJ is converted the same way as in the batch header, so both carry
            // the same number.
            CpfCnpj.Cnpj = Convert.ToUInt64(nfse.Emi_CPF_CNPJ);

            DadosPrestador.CpfCnpj = CpfCnpj;

            ulong InscricaoMunicipal = 0;
            // An unparseable municipal registration becomes 0, as in the batch header.
            InscricaoMunicipal = ulong.TryParse(nfse.Emi_Inscricao_Municipal, out InscricaoMunicipal) ? InscricaoMunicipal : 0;

            DadosPrestador.InscricaoMunicipal = InscricaoMunicipal;

            return DadosPrestador;
        }

        /// <summary>
        /// Carrega a informacao do tipo tcDadosTomador no objeto LoteRps
        /// </summary>
        /// <param name="loteRps"></param>
        /// <param name="nfse"></param>
        /// <returns></returns>
        private EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomador Gerar_Tomador(EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServico infRps, CAD_NFSe nfse)
        {
            var Tomador = infRps.Tomador = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomador();

            //Carrega a informação de inscricão mobiliária
            ulong InscricaoMunicipal = 0;
            InscricaoMunicipal = ulong.TryParse(nfse.Cli_Inscricao_Municipal, out InscricaoMunicipal) ? InscricaoMunicipal : 0;
            // The customer document must hold digits only: 11 characters or fewer selects Cpf,
            // e.g. "12345678901", and longer values select Cnpj; Convert.ToUInt64 throws on any
            // separator.
            var CpfCnpj = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorIdentificacaoTomadorCpfCnpj() { ItemElementName = (nfse.Cli_CPF_CNPJ.Count() <= 11) ? ItemChoiceType.Cpf : ItemChoiceType.Cnpj, Item = Convert.ToUInt64(nfse.Cli_CPF_CNPJ) };

            Tomador.IdentificacaoTomador = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorIdentificacaoTomador() 
            { 
                InscricaoMunicipal = InscricaoMunicipal, 
                CpfCnpj = CpfCnpj
            };
            Tomador.RazaoSocial = nfse.Cli_RazaoSocial;
            var Endereco = Tomador.Endereco = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorEndereco();
            Endereco.Endereco = nfse.Cli_Logradouro;
            // An empty number leaves Numero unset, while a non-numeric one such as "S/N" is sent
            // as 0.
            if (!string.IsNullOrEmpty(nfse.Cli_Numero)) 
            {
                var numero = nfse.Cli_Numero;
                if (Evvavex.Util.ConversorHelper.IsNumeric(numero))
                    Endereco.Numero = Convert.ToUInt32(numero);
                else
                    Endereco.Numero = 0;
            }
            if (!string.IsNullOrEmpty(nfse.Cli_Complemento)) Endereco.Complemento = nfse.Cli_Complemento;
            Endereco.Bairro = nfse.Cli_Bairro;
            // The customer municipality code must be numeric, or Convert.ToUInt64 throws.
            Endereco.CodigoMunicipio = Convert.ToUInt64(nfse.Cli_Cod_Municipio);
            Endereco.Uf = nfse.Cli_Estado;
            Endereco.CodigoPais = 1058;

            string cep = nfse.Cli_CEP;
            int cepInt = 0;
            // The CEP is set only when it parses as an integer: "12345678" is used, while
            // "12345-678" is skipped.
            if (int.TryParse(cep, out cepInt))
            {
                Endereco.Cep = Convert.ToUInt64(cepInt);
            }
            var Contato = new EnviarLoteRpsSincronoEnvioLoteRpsListaRpsRpsTcDeclaracaoPrestacaoServicoInfDeclaracaoPrestacaoServicoTomadorContato();
            ulong telefone = 0;
            // Parentheses, hyphens and spaces are removed, so "(43) 3333-4444" becomes 4333334444;
            // any other non-digit makes the conversion throw.
            if (!string.IsNullOrEmpty(nfse.Cli_Telefone)) telefone = Convert.ToUInt64(nfse.Cli_Telefone.Replace("(", "").Replace(")", "").Replace("-", "").Replace(" ", ""));

            // A phone of 0 or an empty field leaves Telefone unset.
            if (telefone != 0) Contato.Telefone = telefone;

            if (!string.IsNullOrEmpty(nfse.Cli_email)) 
            {
                if (nfse.Cli_email.Contains(";"))
                {
                    // From a list such as "first;second" only "first" is sent.
                    string[] ListaEmails = nfse.Cli_email.Split(new char[] { ';' });
                    Contato.Email = ListaEmails[0];
                }
                else
                {
                    Contato.Email = nfse.Cli_email;
                }
            }
            // Contato is always attached, even when neither phone nor email was set.
            Tomador.Contato = Contato;

            return Tomador;
        }


        /// <summary>
        /// Writes the given response document to the NFSe_RetornoTransmissao folder of a new
        /// Path_Arquivos, named like NFSe_123_5.xml for note 123 of company 5, overwriting any
        /// earlier file with that name.
        /// </summary>
        private void SalvaArquivoRetorno(XmlDocument xmlDoc, CAD_NFSe nfse)
        {
            string NomeArquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            Path_Arquivos path_arq = new Path_Arquivos();
            string caminho = path_arq.NFSe_RetornoTransmissao + @"\" + NomeArquivo;
            xmlDoc.Save(caminho);
        }
    }
}
