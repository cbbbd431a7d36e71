/*
 * Builds the printed receipt for an electronic consumer invoice (NFC-e) and sends it to a thermal
 * printer driver, a PDF generator or a Windows report, choosing the route from a
 * ModeloImpressora_NFCE value. ImprimirNFCE copies the model from the note into the private field,
 * opens the port, normalises fields with AjustaCampos, prints the configured number of copies
 * (plus one "Estabelecimento" copy in contingency) and closes the port. The Epson and Daruma
 * builders assemble one tagged string and send it through imprimeTextoTag. The Bematech builder
 * sends several FormataTX blocks with different font types, then makes a separate QR code call and
 * a guillotine call. Every driver wrapper from ConfiguraModeloImpressora to AcionaGuilhotina
 * switches on the shared field, so the field must be set first, and a model with no case returns 0
 * without calling anything; AbreGaveta and StatusPapel take the model as a parameter instead.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;

namespace Jalritor.NF_e.ImpressaoNFCe
{
    /// <summary>
    /// The only state is the selected printer model. The model assigned by ImprimirNFCE stays in
    /// the instance, so later calls on the same instance to the public wrappers (FechaPorta,
    /// FormataTX, imprimeTextoTag, AcionaGuilhotina) act on that model.
    /// </summary>
    public class Impressao
    {
        /// <summary>
        /// Read by every private and public wrapper that takes no model argument. After the
        /// parameterless constructor it holds the enum's default value until ImprimirNFCE assigns
        /// it from the note.
        /// </summary>
        private ModeloImpressora_NFCE modeloImpressora_NFCE { get; set; }

        /// <summary>
        /// Leaves the model at its default. This is enough for ImprimirNFCE, which always
        /// overwrites the model from the note, and for AbreGaveta and StatusPapel, which take the
        /// model as an argument.
        /// </summary>
        public Impressao() { }

        /// <summary>
        /// Presets the model so the public wrappers (IniciaPorta, FormataTX, AcionaGuilhotina and
        /// others) can be used directly without printing a note. ImprimirNFCE still replaces this
        /// value with nfce.modeloImpressora_NFCE.
        /// </summary>
        public Impressao(ModeloImpressora_NFCE modeloImpressora_NFCe)
        {
            modeloImpressora_NFCE = modeloImpressora_NFCe;
        }

        #region Impressão
        /// <summary>
        /// Returns only the result of FechaPorta. The IniciaPorta result and each per-copy print
        /// result are not returned. via labels the normal copies ("Via Consumidor" by default).
        /// abrePDF is used only by the PDF route, and ListTextoTEF only by the PDF and Windows
        /// report routes. comDetalhamento is not forwarded to those two routes; it affects the
        /// three thermal layouts only.
        /// </summary>
        public int ImprimirNFCE(Entidade.NFe nfce, bool emContigencia, bool comDetalhamento, string via = "Consumidor", bool abrePDF = false, List<string> ListTextoTEF = null)
        {
            // Must run before IniciaPorta, because IniciaPorta and all the later wrappers read
            // this field and not the argument.
            modeloImpressora_NFCE = nfce.modeloImpressora_NFCE;
            // The port name is fixed to "USB". For the Daruma models IniciaPorta ignores the name
            // and runs the driver's port search and product definition instead. For PDF and
            // ImpressoraWindows it has no case and does nothing.
            int ret = IniciaPorta("USB");

            // Runs before any copy is printed because it turns a zero copy count into one, limits
            // the count in contingency, and replaces null text fields with "". The builders depend
            // on that when they compare fields with string.Empty and concatenate them.
            AjustaCampos(ref nfce, emContigencia, via);

            // A model with no case below prints nothing, but FechaPorta is still called and its
            // result returned.
            switch (modeloImpressora_NFCE)
            {
                // Worked example: NumeroViasNFCe = 2, emContigencia = true, via = "Consumidor".
                // AjustaCampos keeps 2, so the loop prints two "Via Consumidor" copies and the
                // contingency branch adds a third labelled "Estabelecimento". With via =
                // "Estabelecimento" in contingency the count is forced to 1, giving two copies,
                // both labelled "Estabelecimento".
                case ModeloImpressora_NFCE.Bematech_32:
                case ModeloImpressora_NFCE.Bematech_64:
                    // Imprime as vias que tem que imprimir
                    for (int i = 0; i < nfce.NumeroViasNFCe; i++)
                    {
                        // Each copy rebuilds and resends the whole receipt, including the logo
                        // bitmap and the final guillotine call inside ImprimirNFCEBematech.
                        ImprimirNFCEBematech(nfce, emContigencia, comDetalhamento, via);
                    }
                    // Se for em contigencia tem que imprimir mais uma via
                    if (emContigencia)
                        ImprimirNFCEBematech(nfce, emContigencia, comDetalhamento, "Estabelecimento");
                    break;

                // Same copy rules as above. Each copy is sent as one tagged string through
                // imprimeTextoTag.
                case ModeloImpressora_NFCE.Epson_32:
                case ModeloImpressora_NFCE.Epson_64:
                    // Imprime as vias que tem que imprimir
                    for (int i = 0; i < nfce.NumeroViasNFCe; i++)
                    {
                        ImprimirNFCEEpson(nfce, emContigencia, comDetalhamento, via);
                    }
                    // Se for em contigencia tem que imprimir mais uma via
                    if (emContigencia)
                        ImprimirNFCEEpson(nfce, emContigencia, comDetalhamento, "Estabelecimento");
                    break;

                // Same copy rules. ImprimirNFCEDaruma sends the logo bitmap for every copy before
                // sending the tagged text.
                case ModeloImpressora_NFCE.Daruma_32:
                case ModeloImpressora_NFCE.Daruma_64:
                    // Imprime as vias que tem que imprimir
                    for (int i = 0; i < nfce.NumeroViasNFCe; i++)
                    {
                        ImprimirNFCEDaruma(nfce, emContigencia, comDetalhamento, via);
                    }
                    // Se for em contigencia tem que imprimir mais uma via
                    if (emContigencia)
                        ImprimirNFCEDaruma(nfce, emContigencia, comDetalhamento, "Estabelecimento");
                    break;

                // Produces the document once, whatever NumeroViasNFCe is, and adds no extra
                // contingency copy on this route. The emContigencia, abrePDF and ListTextoTEF
                // values are passed straight through.
                case ModeloImpressora_NFCE.PDF:
                    new ImpressaoPDF().Imprimir(nfce, emContigencia, abrePDF, ListTextoTEF);
                    break;

                // A new report object is created for each copy.
                case ModeloImpressora_NFCE.ImpressoraWindows:
                    for (int i = 0; i < nfce.NumeroViasNFCe; i++)
                    {
                        // Passes the loop index as the copy number (0, 1, …) and passes the TEF
                        // texts to every normal copy.
                        new ImpressaoReportViewer().ImprimirNFCe(nfce, emContigencia, via, i, ListTextoTEF);
                    }
                    // Imprimi segunda via em contigencia
                    if(emContigencia)
                        new ImpressaoReportViewer().ImprimirNFCe(nfce, emContigencia, "Estabelecimento", 0, null);
                    break;
            }

            // FechaPorta acts only for the Bematech and Epson models. For Daruma, PDF and
            // ImpressoraWindows it returns 0, which becomes the method's result.
            ret = FechaPorta();
            return ret;
        }

        /// <summary>
        /// Normalises the note in place before printing. The via comparison ignores case because it
        /// uses ToUpper, so "consumidor" and "CONSUMIDOR" count as the consumer copy. via is
        /// evaluated only when emContigencia is true.
        /// </summary>
        internal void AjustaCampos(ref Entidade.NFe nfce, bool emContigencia, string via = "Consumidor")
        {
            // A zero copy count would make every copy loop in ImprimirNFCE run zero times, so it
            // is raised to 1. Any other value, including a negative one, is left unchanged.
            if (nfce.NumeroViasNFCe == 0)
                nfce.NumeroViasNFCe = 1;

            // In contingency a non-consumer via gets exactly one copy, because ImprimirNFCE
            // already appends its own "Estabelecimento" copy. For example, 3 copies requested for
            // via "Estabelecimento" become 1, plus the extra copy, for 2 in total.
            if (emContigencia && via.ToUpper() != "CONSUMIDOR")
                nfce.NumeroViasNFCe = 1;

            // These three fields are turned from null into "" so that the builders' checks (such
            // as Emit_InscricaoMunicipal != string.Empty) and string concatenations see an empty
            // string. Non-empty values are kept unchanged. Other fields, such as Emit_NomeFantasia
            // and CaminhoLogoEmpresa, are not normalised here.
            nfce.Emit_InscricaoMunicipal = string.IsNullOrEmpty(nfce.Emit_InscricaoMunicipal) ? "" : nfce.Emit_InscricaoMunicipal;
            nfce.Emit_InscricaoEstadual = string.IsNullOrEmpty(nfce.Emit_InscricaoEstadual) ? "" : nfce.Emit_InscricaoEstadual;
            nfce.Info_Complementares = string.IsNullOrEmpty(nfce.Info_Complementares) ? "" : nfce.Info_Complementares;
        }

        /// <summary>
        /// Método responsável por imprimir a NFCe
        /// </summary>
        /// <param name="nfce"></param>
        /// <param name="emContigencia"></param>
        /// <param name="comDetalhamento"></param>
        /// <param name="via"></param>
        /// <returns></returns>
        private int ImprimirNFCEEpson(Entidade.NFe nfce, bool emContigencia, bool comDetalhamento, string via = "Consumidor")
        {
            // The item count is kept as text because its length reduces the padding of the total
            // on the totals line. With 3 items the total is padded to 12 characters; with 12
            // items, to 11. This keeps the line the same width.
            string qtdItens = nfce.ListaItens.Count.ToString();

            // The whole receipt is built in this one StringBuilder and sent in a single
            // imprimeTextoTag call at the end. Inline tags such as <ce>, <b>, <c>, <qrcode> and
            // <gui> are left for the driver's text-with-tags routine to interpret.
            StringBuilder ret = new StringBuilder();
            // This layout ends lines with Environment.NewLine, while the Bematech builder writes
            // "\n\r" by hand.
            string quebra = Environment.NewLine;

            #region Impressão Empresa
            #region Alinhado a esquerda

            ret.AppendFormat("<ce><b>{0}{1}</b>", nfce.Emit_NomeRazaoSocial, quebra);

            // AjustaCampos does not normalise Emit_NomeFantasia, so only an exact empty string
            // skips this line.
            if (nfce.Emit_NomeFantasia != "")
                ret.AppendFormat("<ce><b>{0}{1}</b></ce>", nfce.Emit_NomeFantasia, quebra);

            ret.AppendFormat("<b>{0}-{1} {2}-{3}{4}</b>", nfce.Emit_Logradouro, nfce.Emit_Numero, nfce.Emit_NomeMunicipio, nfce.Emit_SiglaUF, quebra);

            // "IM: " already has 4 characters, so PadLeft(6) only adds spaces when the
            // registration has fewer than 2 characters. For example, an empty value gives "  IM:
            // ". IE works the same way, with a minimum width of 9.
            string IM = ("IM: " + nfce.Emit_InscricaoMunicipal).PadLeft(6, ' ');
            string IE = ("IE: " + nfce.Emit_InscricaoEstadual).PadLeft(9, ' ');
            // Needs an Emit_CNPJ of at least 14 characters, or Substring throws
            // ArgumentOutOfRangeException. "12345678000190" becomes "CNPJ:12.345.678/0001-90"
            // (2.3.3/4-2 grouping).
            string CNPJ = "CNPJ:" + nfce.Emit_CNPJ.Substring(0, 2) + "." + nfce.Emit_CNPJ.Substring(2, 3) + "." + nfce.Emit_CNPJ.Substring(5, 3) + "/" + nfce.Emit_CNPJ.Substring(8, 4) + "-" + nfce.Emit_CNPJ.Substring(12, 2);

            // The <c> opened here stays open until the closing "</c></ce>" appended just before
            // sending.
            ret.AppendFormat("<c>{0} {1} {2} {3}", CNPJ, IE, IM, quebra);
            ret.AppendFormat("<ce>{0}{1}</ce>", "Telefone: " + nfce.Emit_Telefone, quebra);
            ret.Append("----------------------------------------------------------------" + quebra);
            ret.Append("<b>DANFE NFC-e - Documento Auxiliar da" + quebra);
            ret.Append("Nota Fiscal de Consumidor Eletrônica" + quebra);
            ret.Append("Não permite aproveitamento de crédito ICMS</b>" + quebra);
            #endregion
            ret.Append("----------------------------------------------------------------" + quebra);

            // When comDetalhamento is false the item table is skipped completely, but the
            // subtotal, total and payment lines below are still printed.
            if (comDetalhamento)
            {
                ret.Append("Item  Codigo   Descricao          Qtde    Un   Vl Unit  Vl Total" + quebra);
                ret.Append("----------------------------------------------------------------" + quebra);
                // seq numbers the items from 1 and is printed zero-padded to three digits, for
                // example "001".
                int seq = 0;
                decimal totalItens = 0;
                foreach (Entidade.NFeItem item in nfce.ListaItens)
                {
                    seq++;
                    totalItens += item.Prod_ValorTotalProdutos;
                    // The EAN is preferred when present and is left-padded with zeros to 14
                    // characters. Otherwise the internal code is padded to 6: "42" becomes
                    // "000042". A longer value is not cut.
                    string codProduto = !string.IsNullOrEmpty(item.Prod_CodigoEAN) ? item.Prod_CodigoEAN.PadLeft(14, '0') : item.Prod_Codigo.PadLeft(6, '0');
                    string dscProduto = item.Prod_Descricao;
                    // The unit is cut to two characters so it fits the "Un" column: "UNID" becomes
                    // "UN".
                    string UN = item.Prod_UnidadeComercial.Length > 2 ? item.Prod_UnidadeComercial.Substring(0, 2) : item.Prod_UnidadeComercial;

                    dscProduto = string.Format("{0} {1}", codProduto.PadLeft(2), dscProduto);

                    // Descriptions longer than 32 characters use a multi-line layout. The sequence
                    // number goes on its own line, then 60-character chunks are printed while at
                    // least 32 characters remain, and the final shorter piece goes on the values
                    // line. Trace for 80 characters: the first chunk is 0–59, leaving 20; 20 < 32
                    // stops the loop, so characters 60–79, padded to 29, start the values line.
                    if (dscProduto.Length > 32)
                    {
                        ret.Append(seq.ToString().PadLeft(3, '0') + quebra);
                        int ini = 0, fim = 60;

                        // fim is recomputed on each pass as the characters left, capped at 60. A
                        // remainder below 32 ends the loop and is not printed as its own line.
                        while (ini < dscProduto.Length)
                        {
                            fim = dscProduto.Length - ini;
                            if (fim > 60)
                                fim = 60;
                            if (fim < 32)
                            {
                                break;
                            }


                            if (ini == 0)
                                ret.AppendFormat("{0}{1}", dscProduto.Substring(ini, fim), quebra);
                            else
                                ret.AppendFormat("{0}{1}", dscProduto.Substring(ini, fim), quebra);

                            ini += fim;
                        }

                        if (ini - dscProduto.Length == 0)
                        {
                            ini = 0;
                            fim = 1;
                        }

                        // The values line is the remaining description padded to 29, the quantity
                        // in "n2" padded to 7, the unit, and the unit price and total in "n2"
                        // padded to 9. "n2" follows the current culture: 1234.5 prints as
                        // "1,234.50" under an invariant-like culture and as "1.234,50" under
                        // pt-BR.
                        ret.AppendFormat("{0} {1} {2} {3} {4}{5}", dscProduto.Substring(ini, fim).PadRight(29, ' '),
                            item.Prod_QuantidadeComercial.ToString("n2").PadLeft(7, ' '),
                            UN,
                            item.Prod_ValorUnitario.ToString("n2").PadLeft(9, ' '),
                            item.Prod_ValorTotalProdutos.ToString("n2").PadLeft(9, ' '),
                            quebra);
                    }
                    else
                    {
                        // Short descriptions fit on one line with the sequence number, padded to
                        // 29 so the numeric columns start at the same position for every short
                        // item.
                        ret.AppendFormat("{0} {1} {2} {3} {4} {5}{6}", seq.ToString().PadLeft(3, '0'),
                            dscProduto.PadRight(29, ' '),
                            item.Prod_QuantidadeComercial.ToString("n2").PadLeft(7, ' '),
                            UN,
                            item.Prod_ValorUnitario.ToString("n2").PadLeft(9, ' '),
                            item.Prod_ValorTotalProdutos.ToString("n2").PadLeft(9, ' '),
                            quebra);
                    }

                    // Additional product info is printed indented by two spaces under its item.
                    // Text of up to 32 characters is printed on one line. Longer text goes through
                    // the chunk loop below, which prints pieces of 32 to 60 characters.
                    if (!string.IsNullOrEmpty(item.Prod_InfoAdicionais))
                    {
                        string info = item.Prod_InfoAdicionais;

                        if (info.Length > 32)
                        {
                            int ini = 0, fim = 60;

                            while (ini < info.Length)
                            {
                                fim = info.Length - ini;
                                if (fim > 60)
                                    fim = 60;
                                if (fim < 32)
                                {
                                    break;
                                }

                                ret.AppendFormat("  {0}{1}", info.Substring(ini, fim), quebra);
                                ini += fim;
                            }

                            if (ini - dscProduto.Length == 0)
                            {
                                ini = 0;
                                fim = 0;
                            }
                        }
                        else
                        {
                            ret.AppendFormat("  {0}{1}", info, quebra);
                        }

                    }
                }
            }
            ret.Append("----------------------------------------------------------------" + quebra);

            // The subtotal and discount appear only when there is a discount. The subtotal is
            // summed again from the items' totals with LINQ, so it is printed even when the item
            // table was skipped.
            if (nfce.Icms_ValorTotalDesconto > 0)
            {
                ret.AppendFormat("{0}{1}{2}", "Sub-Total".PadRight(60, ' '), nfce.ListaItens.Sum(x => x.Prod_ValorTotalProdutos).ToString("n2"), quebra);
                ret.AppendFormat("{0}{1}{2}", "Desconto".PadRight(60, ' '), nfce.Icms_ValorTotalDesconto.ToString("n2"), quebra);
            }

            // The text before the value is fixed, so the padding of 13 minus the count's length
            // keeps the line width constant. With 100 items the total is padded to 10 characters.
            ret.AppendFormat("Qtd. total de itens: {0}                 Valor Total:{1}{2}", qtdItens, nfce.Icms_ValorNF.ToString("n2").PadLeft(13 - qtdItens.Length, ' '), quebra);
            ret.Append("Forma de Pagamento                                   Valor Pago " + quebra);

            // Payment codes 1, 2, 3 and 5 get labels, and codes 2, 3 and 5 also show
            // DataVencimento as dd/MM/yyyy. Any other code leaves the label empty, so only the
            // amount is printed, after 60 spaces.
            foreach (Entidade.NFeFormaPagamento foPg in nfce.ListaFormasPagamento)
            {
                string formaPg = string.Empty;
                switch (foPg.FormaPagamento)
                {
                    case 1:
                        formaPg = "Dinheiro";
                        break;
                    case 2:
                        formaPg = string.Format("Cheque  {0}", foPg.DataVencimento.ToString("dd/MM/yyyy"));
                        break;
                    case 3:
                        formaPg = string.Format("Cartão  {0}", foPg.DataVencimento.ToString("dd/MM/yyyy"));
                        break;
                    case 5:
                        formaPg = string.Format("À Prazo  {0}", foPg.DataVencimento.ToString("dd/MM/yyyy"));
                        break;
                }
                // The label is padded, not cut, to 60 characters. A label longer than that pushes
                // the amount to the right.
                ret.AppendFormat("{0}{1}{2}", formaPg.PadRight(60, ' '), foPg.Valor.ToString("n2"), quebra);
            }
            ret.Append("----------------------------------------------------------------" + quebra);

            #region Adiciona Informações Complementares se necessário
            // Because AjustaCampos has already turned null into "", a note without complementary
            // info prints neither this text nor its separator.
            if (!string.IsNullOrEmpty(nfce.Info_Complementares))
            {
                ret.AppendFormat("{0}{1}", nfce.Info_Complementares, quebra);
                ret.Append("----------------------------------------------------------------" + quebra);
            }
            #endregion

            // Ide_Ambiente 2 adds the warning that the note was issued in the homologation
            // environment and has no fiscal value. Any other value prints nothing here.
            if (nfce.Ide_Ambiente == 2)
            {
                ret.Append("EMITIDA EM AMBIENTE DE HOMOLOGAÇÃO SEM VALOR FISCAL" + quebra);
            }

            if (emContigencia)
                ret.Append("EMITIDA EM CONTIGÊNCIA" + quebra);

            // Number and series are zero-padded to 9 and 3 digits: number 123, series 1 gives
            // "NF:000000123 Serie:001", followed by " - Via " and the via label.
            string strNFCE = "NF:" + nfce.Ide_NumeroNF.ToString().PadLeft(9, '0') + " Serie:" + nfce.Ide_Serie.ToString().PadLeft(3, '0');
            ret.AppendFormat("{0} - Via {1}{2}", strNFCE, via, quebra);

            string dtEmissao = "Emissão:" + nfce.Ide_DataHoraEmissao.ToString("dd/MM/yyyy HH:mm:ss");
            ret.AppendFormat("{0}{1}", dtEmissao, quebra);
            ret.Append("Consulta pela chave de acesso em" + quebra);

            // A new NotaFiscalHelper is created for each copy to build the consultation URL
            // printed under the text.
            string urlChaveAcesso = new Jalritor.NF_e.UtilNFe.NotaFiscalHelper().RetornaURLConsultaQrCode(nfce);
            ret.AppendFormat("{0}{1}", urlChaveAcesso, quebra);
            ret.Append("CHAVE DE ACESSO" + quebra);
            // Scanning from the right, the regex puts a space before every 4-character group
            // except a group at the start. A 44-digit access key becomes 11 groups of 4 with 10
            // spaces, 54 characters in all. The first 29 characters are exactly 6 groups (24
            // digits + 5 spaces), and l2 takes the remaining 25, which begin with a space. A key
            // whose formatted form is shorter than 29 characters makes Substring throw.
            string strFormatada = System.Text.RegularExpressions.Regex.Replace(nfce.Ide_ChaveAcessoNFe, "(?!^).{4}", " $0", System.Text.RegularExpressions.RegexOptions.RightToLeft);
            string l1 = strFormatada.Substring(0, 29);
            string l2 = strFormatada.Substring(29, strFormatada.Length - 29);
            ret.AppendFormat("{0}{1}", l1, quebra);
            ret.AppendFormat("{0}{1}", l2, quebra);
            ret.Append("----------------------------------------------------------------" + quebra);

            #region Identificação do Cliente
            // A consumer counts as unidentified only when both CNPJ and CPF are null or empty.
            // Otherwise the CNPJ takes precedence over the CPF, and the name follows on the same
            // line.
            if (string.IsNullOrEmpty(nfce.Dest_CNPJ) && string.IsNullOrEmpty(nfce.Dest_CPF))
                ret.Append("CONSUMIDOR NÃO IDENTIFICADO" + quebra);
            else
            {
                ret.Append("CONSUMIDOR" + quebra);

                string cpfCNPJ = !string.IsNullOrEmpty(nfce.Dest_CNPJ) ? "CNPJ - " + nfce.Dest_CNPJ : "CPF - " + nfce.Dest_CPF;
                string cf = cpfCNPJ + " " + nfce.Dest_NomeRazaoSocial;
                ret.AppendFormat("{0}{1}", cf, quebra);

                if (!string.IsNullOrEmpty(nfce.Dest_Logradouro))
                {
                    // The complement is added, with a leading space, only when it is not exactly
                    // "". The address line is printed only when a street is present.
                    string dest_Endereco = string.Format("{0} {1}{2} {3}{4}", nfce.Dest_Logradouro, nfce.Dest_Numero, nfce.Dest_Complemento != "" ? " " + nfce.Dest_Complemento : "", nfce.Dest_Bairro, quebra);
                    ret.AppendFormat("{0}{1}", dest_Endereco, quebra);
                }
            }
            #endregion

            ret.Append("----------------------------------------------------------------" + quebra);
            ret.Append("QR CODE" + quebra);
            // The QR payload goes inside the driver's <qrcode> tag with a fixed <lmodulo> value of
            // 3. The "QR CODE" caption is printed even when the payload is empty.
            if (!string.IsNullOrEmpty(nfce.InfoSup_QrCode))
            {
                ret.Append("<qrcode>" + nfce.InfoSup_QrCode + "<lmodulo>3</lmodulo></qrcode>" + quebra);
            }
            // The protocol number and authorisation date are printed only outside contingency. The
            // date is formatted by FormatHelper.DataHora.
            if (!emContigencia)
            {
                string dtAutorizacao = Evvavex.Util.FormatHelper.DataHora(nfce.DataHoraAutorizacao);
                ret.AppendFormat("Protocolo {0} {1}{2}", nfce.Protocolo, dtAutorizacao, quebra);
            }

            ret.Append("                                                       by Evvavex" + quebra);
            #endregion

            #region Impressão do Cliente a Prazo
            /// Verifica se a venda foi a Prazo
            /// Se sim acrescenta o parcelamento ao final do cupom
            decimal vlAPrazo = nfce.ListaFormasPagamento.Where(x => x.FormaPagamento == 5).Sum(y => y.Valor);
            // vlAPrazo adds up every payment with code 5. The installment section is appended to
            // the same receipt only when that sum is positive. Each code-5 payment then gets its
            // own line: date padded to 40 and amount padded to 20. Two instalments of 50.00 give
            // vlAPrazo = 100 and two lines, followed by the acknowledgment text and a signature
            // line with the customer's name.
            if (vlAPrazo > 0)
            {
                ret.Append(quebra);
                ret.Append(quebra);
                ret.Append("----------------------------------------------------------------" + quebra);
                ret.Append(quebra);
                ret.Append("P A R C E L A M E N T O S" + quebra);
                ret.Append("Vencimento                                          Valor" + quebra);
                ret.Append(quebra);

                // Obtenho apenas formas bos pag. a prazo
                foreach (Entidade.NFeFormaPagamento foPg in nfce.ListaFormasPagamento)
                {
                    if (foPg.FormaPagamento == 5)
                    {
                        ret.AppendFormat("{0}{1}{2}", foPg.DataVencimento.ToString("dd/MM/yyyy").PadRight(40, ' '), foPg.Valor.ToString("n2").PadLeft(20, ' '), quebra);
                    }
                }
                ret.Append(quebra);
                ret.Append("Recebi os produtos do Cupom Fiscal Nro." + nfce.Ide_NumeroNF.ToString() + quebra);
                ret.Append("Autorizo a emissao dos referidos titulos com" + quebra);
                ret.Append("os vencimentos e valores acima expressos." + quebra);
                ret.Append(quebra);
                ret.Append("_________________________________________________________" + quebra);
                ret.AppendFormat("     {0}{1}", nfce.Dest_NomeRazaoSocial, quebra);
                ret.Append(quebra);
                ret.Append(quebra);
            }
            #endregion

            // Closes the <c> and <ce> opened in the header and appends the <gui> tag as the last
            // element of the text.
            ret.AppendFormat("</c></ce><gui></gui>" + quebra);

            // The whole receipt goes to the driver in one call. Its status code is this method's
            // result, which ImprimirNFCE does not pass on.
            int retorno = imprimeTextoTag(ret.ToString());
            return retorno;
        }


        /// <summary>
        /// Método responsável por imprimir a NFCe
        /// </summary>
        /// <param name="nfce"></param>
        /// <param name="emContigencia"></param>
        /// <param name="comDetalhamento"></param>
        /// <param name="via"></param>
        /// <returns></returns>
        private int ImprimirNFCEDaruma(Entidade.NFe nfce, bool emContigencia, bool comDetalhamento, string via = "Consumidor")
        {
            // Same item-count text and padding rule as in the Epson layout.
            string qtdItens = nfce.ListaItens.Count.ToString();

            StringBuilder ret = new StringBuilder();
            string quebra = Environment.NewLine;

            #region Impressão Empresa
            #region Alinhado a esquerda

            // The logo is sent through ImprimeBitmap, which for the Daruma models calls the
            // driver's BMP routine, before any text. AjustaCampos does not normalise
            // CaminhoLogoEmpresa, so only an exact "" skips it.
            if (nfce.CaminhoLogoEmpresa != "")
                ImprimeBitmap(nfce.CaminhoLogoEmpresa, 0);

            // Unlike the Epson layout, <c> is opened on the very first line and closed only by the
            // final "</c>". Each centred block is wrapped in its own <ce>…</ce>.
            ret.AppendFormat("<c><ce><b>{0}{1}</b></ce>", nfce.Emit_NomeRazaoSocial, quebra);

            if (nfce.Emit_NomeFantasia != "")
                ret.AppendFormat("<ce><b>{0}{1}</b></ce>", nfce.Emit_NomeFantasia, quebra);

            ret.AppendFormat("<ce><b>{0}-{1} {2}-{3}{4}</b></ce>", nfce.Emit_Logradouro, nfce.Emit_Numero, nfce.Emit_NomeMunicipio, nfce.Emit_SiglaUF, quebra);

            // The municipal registration is omitted completely when empty. Because AjustaCampos
            // turned null into "", this comparison also catches a missing value.
            string IM = nfce.Emit_InscricaoMunicipal != string.Empty ? ("IM: " + nfce.Emit_InscricaoMunicipal).PadLeft(6, ' ') : string.Empty;
            string IE = ("IE: " + nfce.Emit_InscricaoEstadual).PadLeft(9, ' ');
            string CNPJ = "CNPJ:" + nfce.Emit_CNPJ.Substring(0, 2) + "." + nfce.Emit_CNPJ.Substring(2, 3) + "." + nfce.Emit_CNPJ.Substring(5, 3) + "/" + nfce.Emit_CNPJ.Substring(8, 4) + "-" + nfce.Emit_CNPJ.Substring(12, 2);

            ret.AppendFormat("<ce>{0} {1} {2} {3}</ce>", CNPJ, IE, IM, quebra);
            ret.AppendFormat("<ce>{0}{1}</ce>", "Telefone: " + nfce.Emit_Telefone, quebra);
            // This layout uses a narrower separator, header row and padding than the Epson one, so
            // every width below is smaller.
            ret.Append("---------------------------------------------------------" + quebra);
            ret.Append("<ce><b>DANFE NFC-e - Documento Auxiliar da" + quebra);
            ret.Append("Nota Fiscal de Consumidor Eletrônica" + quebra);
            ret.Append("Não permite aproveitamento de crédito ICMS</b></ce>" + quebra);
            #endregion
            ret.Append("---------------------------------------------------------" + quebra);

            if (comDetalhamento)
            {
                ret.Append("Item  Codigo   Descricao     Qtde   Un  Vl Unit  Vl Total" + quebra);
                ret.Append("---------------------------------------------------------" + quebra);
                int seq = 0;
                decimal totalItens = 0;
                foreach (Entidade.NFeItem item in nfce.ListaItens)
                {
                    seq++;
                    totalItens += item.Prod_ValorTotalProdutos;
                    string codProduto = !string.IsNullOrEmpty(item.Prod_CodigoEAN) ? item.Prod_CodigoEAN.PadLeft(14, '0') : item.Prod_Codigo.PadLeft(6, '0');
                    string dscProduto = item.Prod_Descricao;
                    string UN = item.Prod_UnidadeComercial.Length > 2 ? item.Prod_UnidadeComercial.Substring(0, 2) : item.Prod_UnidadeComercial;

                    dscProduto = string.Format("{0} {1}", codProduto.PadLeft(2), dscProduto);

                    // This layout uses a threshold of 22 and chunks of 53, in place of 32 and 60.
                    // The sequence number is followed by a space on the same line as the first
                    // chunk. Trace for 70 characters: the chunk 0–52 is printed after "001 ", 17
                    // characters remain, 17 < 22 stops the loop, and characters 53–69, padded to
                    // 26, start the values line.
                    if (dscProduto.Length > 22)
                    {
                        ret.Append(seq.ToString().PadLeft(3, '0') + " ");
                        int ini = 0, fim = 53;

                        while (ini < dscProduto.Length)
                        {
                            fim = dscProduto.Length - ini;
                            if (fim > 53)
                                fim = 53;
                            if (fim < 22)
                            {
                                break;
                            }


                            if (ini == 0)
                                ret.AppendFormat("{0}{1}", dscProduto.Substring(ini, fim), quebra);
                            else
                                ret.AppendFormat("{0}{1}", dscProduto.Substring(ini, fim), quebra);

                            ini += fim;
                        }

                        if (ini - dscProduto.Length == 0)
                        {
                            ini = 0;
                            fim = 0;
                        }

                        // On the continuation line the description piece is padded to 26, wider
                        // than the 22 used on the single-line branch, because no sequence number
                        // comes before it.
                        ret.AppendFormat("{0} {1} {2} {3} {4}{5}", dscProduto.Substring(ini, fim).PadRight(26, ' '),
                            item.Prod_QuantidadeComercial.ToString("n2").PadLeft(7, ' '),
                            UN,
                            item.Prod_ValorUnitario.ToString("n2").PadLeft(9, ' '),
                            item.Prod_ValorTotalProdutos.ToString("n2").PadLeft(9, ' '),
                            quebra);
                    }
                    else
                    {
                        // Short descriptions are padded to 22, matching the narrower "Descricao"
                        // column of this layout's header.
                        ret.AppendFormat("{0} {1} {2} {3} {4} {5}{6}", seq.ToString().PadLeft(3, '0'),
                            dscProduto.PadRight(22, ' '),
                            item.Prod_QuantidadeComercial.ToString("n2").PadLeft(7, ' '),
                            UN,
                            item.Prod_ValorUnitario.ToString("n2").PadLeft(9, ' '),
                            item.Prod_ValorTotalProdutos.ToString("n2").PadLeft(9, ' '),
                            quebra);
                    }

                    // Additional info uses the same 32/60 thresholds as the Epson layout, not the
                    // 22/53 used for descriptions here.
                    if (!string.IsNullOrEmpty(item.Prod_InfoAdicionais))
                    {
                        string info = item.Prod_InfoAdicionais;

                        if (info.Length > 32)
                        {
                            int ini = 0, fim = 60;

                            while (ini < info.Length)
                            {
                                fim = info.Length - ini;
                                if (fim > 60)
                                    fim = 60;
                                if (fim < 32)
                                {
                                    break;
                                }

                                ret.AppendFormat("  {0}{1}", info.Substring(ini, fim), quebra);
                                ini += fim;
                            }

                            if (ini - dscProduto.Length == 0)
                            {
                                ini = 0;
                                fim = 0;
                            }
                        }
                        else
                        {
                            ret.AppendFormat("  {0}{1}", info, quebra);
                        }

                    }
                }
            }
            ret.Append("---------------------------------------------------------" + quebra);

            // The subtotal is recomputed from the item totals, as in the Epson layout, and is
            // shown only when there is a discount.
            if (nfce.Icms_ValorTotalDesconto > 0)
            {
                ret.AppendFormat("{0}{1}{2}", "Sub-Total".PadRight(52, ' '), nfce.ListaItens.Sum(x => x.Prod_ValorTotalProdutos).ToString("n2"), quebra);
                ret.AppendFormat("{0}{1}{2}", "Desconto".PadRight(53, ' '), nfce.Icms_ValorTotalDesconto.ToString("n2"), quebra);
            }

            ret.AppendFormat("Qtd. total de itens: {0}           Valor Total:{1}{2}", qtdItens, nfce.Icms_ValorNF.ToString("n2").PadLeft(13 - qtdItens.Length, ' '), quebra);
            ret.Append("Forma de Pagamento                             Valor Pago" + quebra);

            foreach (Entidade.NFeFormaPagamento foPg in nfce.ListaFormasPagamento)
            {
                string formaPg = string.Empty;
                switch (foPg.FormaPagamento)
                {
                    case 1:
                        formaPg = "Dinheiro";
                        break;
                    case 2:
                        formaPg = string.Format("Cheque  {0}", foPg.DataVencimento.ToString("dd/MM/yyyy"));
                        break;
                    case 3:
                        formaPg = string.Format("Cartão  {0}", foPg.DataVencimento.ToString("dd/MM/yyyy"));
                        break;
                    case 5:
                        formaPg = string.Format("À Prazo  {0}", foPg.DataVencimento.ToString("dd/MM/yyyy"));
                        break;
                }
                // Labels are padded to 52 so that amounts start in the same column as the "Valor
                // Pago" header.
                ret.AppendFormat("{0}{1}{2}", formaPg.PadRight(52, ' '), foPg.Valor.ToString("n2"), quebra);
            }
            ret.Append("---------------------------------------------------------" + quebra);

            #region Adiciona Informações Complementares se necessário
            if (!string.IsNullOrEmpty(nfce.Info_Complementares))
            {
                ret.AppendFormat("{0}{1}", nfce.Info_Complementares, quebra);
                ret.Append("---------------------------------------------------------" + quebra);
            }
            #endregion
            // This <ce> wraps everything from the environment and contingency warnings down to the
            // access key, and is closed just before the separator that follows.
            ret.Append("<ce>");
            if (nfce.Ide_Ambiente == 2)
            {
                ret.Append("EMITIDA EM AMBIENTE DE HOMOLOGAÇÃO SEM VALOR FISCAL" + quebra);
            }

            if (emContigencia)
                ret.Append("EMITIDA EM CONTIGÊNCIA" + quebra);

            string strNFCE = "NF:" + nfce.Ide_NumeroNF.ToString().PadLeft(9, '0') + " Serie:" + nfce.Ide_Serie.ToString().PadLeft(3, '0');
            ret.AppendFormat("{0} - Via {1}{2}", strNFCE, via, quebra);

            string dtEmissao = "Emissão:" + nfce.Ide_DataHoraEmissao.ToString("dd/MM/yyyy HH:mm:ss");
            ret.AppendFormat("{0}{1}", dtEmissao, quebra);
            ret.Append("Consulta pela chave de acesso em" + quebra);

            string urlChaveAcesso = new Jalritor.NF_e.UtilNFe.NotaFiscalHelper().RetornaURLConsultaQrCode(nfce);
            ret.AppendFormat("{0}{1}", urlChaveAcesso, quebra);
            ret.Append("CHAVE DE ACESSO" + quebra);
            // The same right-to-left grouping and 29-character split are used as in the Epson
            // layout, so a 44-digit key again prints as 6 groups followed by 5 groups.
            string strFormatada = System.Text.RegularExpressions.Regex.Replace(nfce.Ide_ChaveAcessoNFe, "(?!^).{4}", " $0", System.Text.RegularExpressions.RegexOptions.RightToLeft);
            string l1 = strFormatada.Substring(0, 29);
            string l2 = strFormatada.Substring(29, strFormatada.Length - 29);
            ret.AppendFormat("{0}{1}", l1, quebra);
            ret.AppendFormat("{0}{1}", l2, quebra);
            ret.Append("</ce>");
            ret.Append("---------------------------------------------------------" + quebra);

            #region Identificação do Cliente
            // The consumer block is centred. The unidentified case is a single centred line, while
            // the identified case wraps its lines in one <ce>…</ce>.
            if (string.IsNullOrEmpty(nfce.Dest_CNPJ) && string.IsNullOrEmpty(nfce.Dest_CPF))
                ret.Append("<ce>CONSUMIDOR NÃO IDENTIFICADO</ce>" + quebra);
            else
            {
                ret.Append("<ce>");
                ret.Append("CONSUMIDOR" + quebra);

                string cpfCNPJ = !string.IsNullOrEmpty(nfce.Dest_CNPJ) ? "CNPJ - " + nfce.Dest_CNPJ : "CPF - " + nfce.Dest_CPF;
                string cf = cpfCNPJ + " " + nfce.Dest_NomeRazaoSocial;
                ret.AppendFormat("{0}{1}", cf, quebra);

                if (!string.IsNullOrEmpty(nfce.Dest_Logradouro))
                {
                    string dest_Endereco = string.Format("{0} {1}{2} {3}{4}", nfce.Dest_Logradouro, nfce.Dest_Numero, nfce.Dest_Complemento != "" ? " " + nfce.Dest_Complemento : "", nfce.Dest_Bairro, quebra);
                    ret.AppendFormat("{0}{1}", dest_Endereco, quebra);
                }

                ret.Append("</ce>");
            }
            #endregion

            ret.Append("---------------------------------------------------------" + quebra);
            // The QR caption, the QR tag and the protocol line share one centred block, closed
            // before the footer.
            ret.Append("<ce>");
            ret.Append("QR CODE" + quebra);

            if (!string.IsNullOrEmpty(nfce.InfoSup_QrCode))
            {
                ret.Append("<qrcode>" + nfce.InfoSup_QrCode + "<lmodulo>3</lmodulo></qrcode>" + quebra);
            }
            if (!emContigencia)
            {
                string dtAutorizacao = Evvavex.Util.FormatHelper.DataHora(nfce.DataHoraAutorizacao);
                ret.AppendFormat("Protocolo {0} {1}{2}", nfce.Protocolo, dtAutorizacao, quebra);
            }

            ret.Append("</ce>");
            ret.Append("<i><n>                                       by Evvavex</n></i>" + quebra);
            #endregion

            #region Impressão do Cliente a Prazo
            /// Verifica se a venda foi a Prazo
            /// Se sim acrescenta o parcelamento ao final do cupom
            decimal vlAPrazo = nfce.ListaFormasPagamento.Where(x => x.FormaPagamento == 5).Sum(y => y.Valor);
            // The installment section gets its own <c><ce> wrapper, closed at its end, so its text
            // is condensed and centred. Dates are padded to 37, narrower than the 40 used by the
            // other layouts.
            if (vlAPrazo > 0)
            {
                ret.Append("<c><ce>");
                ret.Append(quebra);
                ret.Append(quebra);
                ret.Append("---------------------------------------------------------" + quebra);
                ret.Append(quebra);
                ret.Append("P A R C E L A M E N T O S" + quebra);
                ret.Append("Vencimento                                          Valor" + quebra);
                ret.Append(quebra);

                // Obtenho apenas formas bos pag. a prazo
                foreach (Entidade.NFeFormaPagamento foPg in nfce.ListaFormasPagamento)
                {
                    if (foPg.FormaPagamento == 5)
                    {
                        ret.AppendFormat("{0}{1}{2}", foPg.DataVencimento.ToString("dd/MM/yyyy").PadRight(37, ' '), foPg.Valor.ToString("n2").PadLeft(20, ' '), quebra);
                    }
                }
                ret.Append(quebra);
                ret.Append("Recebi os produtos do Cupom Fiscal Nro." + nfce.Ide_NumeroNF.ToString() + quebra);
                ret.Append("Autorizo a emissao dos referidos titulos com" + quebra);
                ret.Append("os vencimentos e valores acima expressos." + quebra);
                ret.Append(quebra);
                ret.Append("_________________________________________________________" + quebra);
                ret.AppendFormat("     {0}{1}", nfce.Dest_NomeRazaoSocial, quebra);
                ret.Append(quebra);
                ret.Append(quebra);
                ret.Append("</ce></c>");
            }
            #endregion

            // Closes the <c> opened on the first header line and appends <gui>. The result of the
            // single send call becomes this method's return value.
            ret.AppendFormat("</c><gui></gui>" + quebra);

            int retorno = imprimeTextoTag(ret.ToString());
            return retorno;
        }


        /// <summary>
        /// Método responsável por imprimir a NFCe
        /// </summary>
        /// <param name="nfce"></param>
        /// <param name="emContigencia"></param>
        /// <param name="comDetalhamento"></param>
        /// <param name="via"></param>
        /// <returns></returns>
        private int ImprimirNFCEBematech(Entidade.NFe nfce, bool emContigencia, bool comDetalhamento, string via = "Consumidor")
        {
            // ret is overwritten by each driver call, so the method returns only the
            // AcionaGuilhotina result. Status codes from earlier calls are dropped.
            int ret = 0;

            string qtdItens = nfce.ListaItens.Count.ToString();

            #region Impressão Logo
            // The logo is printed through the driver's bitmap routine with mode 0 before any text
            // block. This runs again for every copy that ImprimirNFCE requests.
            if (nfce.CaminhoLogoEmpresa != "")
                ret = ImprimeBitmap(nfce.CaminhoLogoEmpresa, 0);
            #endregion

            #region Impressão Empresa
            #region Alinhado a esquerda

            // This printer gets no tag markup. Text is sent in separate FormataTX blocks, each
            // with its own font type and flags, lines end with "\n\r", and centring is done by
            // padding with spaces (centralizaTexto or fixed leading spaces).
            StringBuilder msg = new StringBuilder();
            // Font type 2 lines are centred on a width of 50 by centralizaTexto.
            msg.AppendFormat("{0}\n\r", centralizaTexto(nfce.Emit_NomeRazaoSocial, 2));
            if (nfce.Emit_NomeFantasia != "")
                msg.AppendFormat("{0}\n\r", centralizaTexto(nfce.Emit_NomeFantasia, 2));
            string infoEnde = string.Format("{0}, {1} - {2}-{3}", nfce.Emit_Logradouro, nfce.Emit_Numero, nfce.Emit_NomeMunicipio, nfce.Emit_SiglaUF);
            msg.AppendFormat("{0}\n\r", centralizaTexto(infoEnde, 2));

            // The header block is sent with font type 2 and the last flag (enfatizado) set to 1.
            ret = FormataTX(msg.ToString(), 2, 0, 0, 0, 1);
            #endregion
            #region Fonte - 1

            msg = new StringBuilder();
            // An empty municipal registration is left out instead of printing "IM:" with nothing
            // after it.
            string IM = nfce.Emit_InscricaoMunicipal != string.Empty ? "IM:" + nfce.Emit_InscricaoMunicipal : string.Empty;

            string IE = "IE:" + nfce.Emit_InscricaoEstadual;
            string CNPJ = "CNPJ:" + nfce.Emit_CNPJ.Substring(0, 2) + "." + nfce.Emit_CNPJ.Substring(2, 3) + "." + nfce.Emit_CNPJ.Substring(5, 3) + "/" + nfce.Emit_CNPJ.Substring(8, 4) + "-" + nfce.Emit_CNPJ.Substring(12, 2);
            string infoCNPJ = string.Format("{0} {1} {2}", CNPJ, IE, IM);
            // Font type 1 lines are centred on a width of 67, so this block must be sent with
            // TipoLetra 1 to match the padding.
            msg.AppendFormat("{0}\n\r", centralizaTexto(infoCNPJ, 1));

            ret = FormataTX(msg.ToString(), 1, 0, 0, 0, 0);

            msg = new StringBuilder();
            msg.AppendFormat("{0}\n\r", centralizaTexto("Telefone: " + nfce.Emit_Telefone, 1));
            ret = FormataTX(msg.ToString(), 1, 0, 0, 0, 0);

            // The banner lines are centred by hand with fixed leading spaces for the type 1 width,
            // and are sent together with the separators in one emphasised block.
            msg = new StringBuilder();
            msg.Append("-------------------------------------------------------------------\n\r");
            msg.Append("              DANFE NFC-e - Documento Auxiliar da \n\r");
            msg.Append("             Nota Fiscal de Consumidor Eletrônica \n\r");
            msg.Append("          Não permite aproveitamento de crédito ICMS\n\r");

            #endregion
            msg.Append("-------------------------------------------------------------------\n\r");
            ret = FormataTX(msg.ToString(), 1, 0, 0, 0, 1);

            msg = new StringBuilder();

            #region Detalhamento
            if (comDetalhamento)
            {
                ret = FormataTX(msg.ToString(), 2, 0, 0, 0, 0);

                msg = new StringBuilder();
                msg.Append("Item  Codigo      Descricao          Qtde    Un   Vl Unit  Vl Total\n\r");
                msg.Append("-------------------------------------------------------------------\n\r");

                int seq = 0;
                decimal totalItens = 0;
                foreach (Entidade.NFeItem item in nfce.ListaItens)
                {
                    seq++;
                    totalItens += item.Prod_ValorTotalProdutos;
                    string codProduto = !string.IsNullOrEmpty(item.Prod_CodigoEAN) ? item.Prod_CodigoEAN.PadLeft(14, '0') : item.Prod_Codigo.PadLeft(6, '0');
                    string dscProduto = item.Prod_Descricao;
                    string UN = item.Prod_UnidadeComercial.Length > 2 ? item.Prod_UnidadeComercial.Substring(0, 2) : item.Prod_UnidadeComercial;
                    // Unlike the other two layouts, the code is joined to the description here
                    // without any further padding.
                    dscProduto = string.Format("{0} {1}", codProduto, dscProduto);

                    // Same 32/60 chunking as the Epson layout. The first chunk follows the
                    // sequence number after one space, later chunks are indented by four spaces,
                    // and the values line is indented by four with the final piece padded to 32.
                    // Trace for 80 characters: "001 " + characters 0–59, then "    " + characters
                    // 60–79, padded to 32, followed by the values.
                    if (dscProduto.Length > 32)
                    {
                        msg.Append(seq.ToString().PadLeft(3, '0'));
                        int ini = 0, fim = 60;

                        while (ini < dscProduto.Length)
                        {
                            fim = dscProduto.Length - ini;
                            if (fim > 60)
                                fim = 60;
                            if (fim < 32)
                            {
                                break;
                            }


                            if (ini == 0)
                                msg.AppendFormat(" {0}\n\r", dscProduto.Substring(ini, fim));
                            else
                                msg.AppendFormat("    {0}\n\r", dscProduto.Substring(ini, fim));

                            ini += fim;
                        }

                        if (ini - dscProduto.Length == 0)
                        {
                            ini = 0;
                            fim = 0;
                        }

                        msg.AppendFormat("    {0} {1} {2} {3} {4}\n\r", dscProduto.Substring(ini, fim).PadRight(32, ' '),
                            item.Prod_QuantidadeComercial.ToString("n2").PadLeft(7, ' '),
                            UN,
                            item.Prod_ValorUnitario.ToString("n2").PadLeft(9, ' '),
                            item.Prod_ValorTotalProdutos.ToString("n2").PadLeft(9, ' '));
                    }
                    else
                    {
                        // Short descriptions are padded to 32 after the sequence number, which
                        // matches the wider "Descricao" column in this layout's header.
                        msg.AppendFormat("{0} {1} {2} {3} {4} {5}\n\r", seq.ToString().PadLeft(3, '0'),
                            dscProduto.PadRight(32, ' '),
                            item.Prod_QuantidadeComercial.ToString("n2").PadLeft(7, ' '),
                            UN,
                            item.Prod_ValorUnitario.ToString("n2").PadLeft(9, ' '),
                            item.Prod_ValorTotalProdutos.ToString("n2").PadLeft(9, ' '));
                    }

                    if (!string.IsNullOrEmpty(item.Prod_InfoAdicionais))
                    {
                        string info = item.Prod_InfoAdicionais;

                        if (info.Length > 32)
                        {
                            int ini = 0, fim = 60;

                            while (ini < info.Length)
                            {
                                fim = info.Length - ini;
                                if (fim > 60)
                                    fim = 60;
                                if (fim < 32)
                                {
                                    break;
                                }

                                msg.AppendFormat("  {0}\n\r", info.Substring(ini, fim));
                                ini += fim;
                            }

                            if (ini - dscProduto.Length == 0)
                            {
                                ini = 0;
                                fim = 0;
                            }
                        }
                        else
                        {
                            msg.AppendFormat("  {0}\n\r", info);
                        }

                    }
                }

                // The whole item table goes out in one FormataTX call with font type 1, and only
                // when comDetalhamento is true.
                ret = FormataTX(msg.ToString(), 1, 0, 0, 0, 0);
            }
            #endregion

            // Everything from the totals down to the "QR CODE" caption is collected in this
            // builder and sent in the single FormataTX call made just before the QR code.
            msg = new StringBuilder();
            msg.Append("-------------------------------------------------------------------\n\r");
            if (nfce.Icms_ValorTotalDesconto > 0)
            {
                // Lines in this section start with a space, and labels are padded to 60 before the
                // value.
                msg.AppendFormat(" {0}{1}\n\r", "Sub-Total".PadRight(60, ' '), nfce.ListaItens.Sum(x => x.Prod_ValorTotalProdutos).ToString("n2"));
                msg.AppendFormat(" {0}{1}\n\r", "Desconto".PadRight(60, ' '), nfce.Icms_ValorTotalDesconto.ToString("n2"));
            }
            // The same width rule applies as in the other layouts: the total is padded to 13 minus
            // the length of the item count.
            msg.AppendFormat(" Qtd. total de itens: {0}                   Valor Total:{1}\n\r", qtdItens, nfce.Icms_ValorNF.ToString("n2").PadLeft(13 - qtdItens.Length, ' '));
            msg.Append(" Forma de Pagamento                                     Valor Pago \n\r");

            foreach (Entidade.NFeFormaPagamento foPg in nfce.ListaFormasPagamento)
            {
                string formaPg = string.Empty;
                switch (foPg.FormaPagamento)
                {
                    case 1:
                        formaPg = "Dinheiro";
                        break;
                    case 2:
                        formaPg = string.Format("Cheque  {0}", foPg.DataVencimento.ToString("dd/MM/yyyy"));
                        break;
                    case 3:
                        formaPg = string.Format("Cartão  {0}", foPg.DataVencimento.ToString("dd/MM/yyyy"));
                        break;
                    case 5:
                        formaPg = string.Format("À Prazo  {0}", foPg.DataVencimento.ToString("dd/MM/yyyy"));
                        break;
                }
                msg.AppendFormat(" {0}{1}\n\r", formaPg.PadRight(60, ' '), foPg.Valor.ToString("n2"));
            }
            msg.Append("-------------------------------------------------------------------\n\r");

            #region Adiciona Informações Complementares se necessário
            if (!string.IsNullOrEmpty(nfce.Info_Complementares))
            {
                msg.AppendFormat("{0}\n\r", nfce.Info_Complementares);
                msg.Append("-------------------------------------------------------------------\n\r");
            }
            #endregion

            if (nfce.Ide_Ambiente == 2)
            {
                msg.Append("       EMITIDA EM AMBIENTE DE HOMOLOGAÇÃO SEM VALOR FISCAL\n\r");
            }

            if (emContigencia)
                msg.Append("                     EMITIDA EM CONTIGÊNCIA\n\r");

            string strNFCE = "NF:" + nfce.Ide_NumeroNF.ToString().PadLeft(9, '0') + " Serie:" + nfce.Ide_Serie.ToString().PadLeft(3, '0');
            // Fixed leading spaces centre the note number and via label on the type 1 line.
            msg.AppendFormat("             {0} - Via {1}\n\r", strNFCE, via);

            string dtEmissao = "Emissão:" + nfce.Ide_DataHoraEmissao.ToString("dd/MM/yyyy HH:mm:ss");
            // "Emissão:" (8 characters) plus "dd/MM/yyyy HH:mm:ss" (19 characters) makes 27.
            // PadLeft(37) adds 10 spaces, and with the 9 literal spaces the line starts after 19
            // spaces.
            msg.AppendFormat("         {0}\n\r", dtEmissao.PadLeft(37, ' '));

            msg.Append("               Consulta pela chave de acesso em\n\r");

            string urlChaveAcesso = new Jalritor.NF_e.UtilNFe.NotaFiscalHelper().RetornaURLConsultaQrCode(nfce);
            msg.AppendFormat("         {0}\n\r", urlChaveAcesso);
            msg.Append("                        CHAVE DE ACESSO\n\r");
            string strFormatada = System.Text.RegularExpressions.Regex.Replace(nfce.Ide_ChaveAcessoNFe, "(?!^).{4}", " $0", System.Text.RegularExpressions.RegexOptions.RightToLeft);
            string l1 = strFormatada.Substring(0, 29);
            string l2 = strFormatada.Substring(29, strFormatada.Length - 29);
            // For a 44-digit key, l1 (29 characters) padded to 38 gets 9 spaces, and l2 (25
            // characters) padded to 35 gets 10. Each also has the 9 literal spaces in front.
            msg.AppendFormat("         {0}\n\r", l1.PadLeft(38, ' '));
            msg.AppendFormat("         {0}\n\r", l2.PadLeft(35, ' '));

            msg.Append("-------------------------------------------------------------------\n\r");

            #region Identificação do Cliente
            if (string.IsNullOrEmpty(nfce.Dest_CNPJ) && string.IsNullOrEmpty(nfce.Dest_CPF))
                msg.Append("                     CONSUMIDOR NÃO IDENTIFICADO\n\r");
            else
            {
                msg.Append("                           CONSUMIDOR\n\r");

                string cpfCNPJ = !string.IsNullOrEmpty(nfce.Dest_CNPJ) ? "CNPJ - " + nfce.Dest_CNPJ : "CPF - " + nfce.Dest_CPF;
                string cf = cpfCNPJ + " " + nfce.Dest_NomeRazaoSocial;
                msg.AppendFormat(" {0}\n\r", cf);

                if (!string.IsNullOrEmpty(nfce.Dest_Logradouro))
                {
                    string dest_Endereco = string.Format("{0} {1}{2} {3}", nfce.Dest_Logradouro, nfce.Dest_Numero, nfce.Dest_Complemento != "" ? " " + nfce.Dest_Complemento : "", nfce.Dest_Bairro);
                    msg.AppendFormat(" {0}\n\r", dest_Endereco);
                }
            }
            #endregion

            msg.Append("-------------------------------------------------------------------\n\r");
            // The caption has no line break. The block is sent before the QR call so that all the
            // text above prints ahead of the code.
            msg.Append("                         QR CODE");
            ret = FormataTX(msg.ToString(), 1, 0, 0, 0, 0);
            if (!string.IsNullOrEmpty(nfce.InfoSup_QrCode))
            {
                // The QR code is printed through the driver's dedicated routine
                // (ImprimeCodigoQRCode), not as a tag inside the text.
                ret = ImprimeCodigoQRCode(nfce.InfoSup_QrCode);
            }
            // In contingency the protocol block is skipped. Otherwise it is sent on its own with
            // font type 2.
            if (!emContigencia)
            {
                msg = new StringBuilder();
                string dtAutorizacao = Evvavex.Util.FormatHelper.DataHora(nfce.DataHoraAutorizacao);
                msg.AppendFormat("   Protocolo {0} {1}\n\r", nfce.Protocolo, dtAutorizacao);
                ret = FormataTX(msg.ToString(), 2, 0, 0, 0, 0);
            }
            msg = new StringBuilder();
            msg.AppendFormat("                                         by Evvavex");
            // The footer is sent with font type 3 and the enfatizado flag set, and has no line
            // break of its own.
            ret = FormataTX(msg.ToString(), 3, 0, 0, 0, 1);
            #endregion

            #region Impressão do Cliente a Prazo
            /// Verifica se a venda foi a Prazo
            /// Se sim faz a Impressão a parte, para não misturar os tipos de fontes
            decimal vlAPrazo = nfce.ListaFormasPagamento.Where(x => x.FormaPagamento == 5).Sum(y => y.Valor);
            // Same selection as the other layouts: only payments with code 5, and only when their
            // sum is positive. The block is sent with font type 1 and no flags, with each line
            // indented by two spaces and the date and amount padded to 40 and 20.
            if (vlAPrazo > 0)
            {
                msg = new StringBuilder();
                msg.Append("\n\r");
                msg.Append("\n\r");
                msg.Append("-------------------------------------------------------------------\n\r");
                msg.Append("\n\r");
                msg.Append("                     P A R C E L A M E N T O S\n\r");
                msg.Append("  Vencimento                                           Valor\n\r");
                msg.Append("\n\r");

                // Obtenho apenas formas bos pag. a prazo
                foreach (Entidade.NFeFormaPagamento foPg in nfce.ListaFormasPagamento)
                {
                    if (foPg.FormaPagamento == 5)
                    {
                        msg.AppendFormat("  {0}{1}\n\r", foPg.DataVencimento.ToString("dd/MM/yyyy").PadRight(40, ' '), foPg.Valor.ToString("n2").PadLeft(20, ' '));
                    }
                }
                msg.Append("\n\r");
                msg.Append("         Recebi os produtos do Cupom Fiscal Nro." + nfce.Ide_NumeroNF.ToString() + "\n\r");
                msg.Append("         Autorizo a emissao dos referidos titulos com\n\r");
                msg.Append("         os vencimentos e valores acima expressos.\n\r");
                msg.Append("\n\r");
                msg.Append("     _________________________________________________________\n\r");
                msg.AppendFormat("     {0}\n\r", nfce.Dest_NomeRazaoSocial);
                msg.Append("\n\r");
                msg.Append("\n\r");
                ret = FormataTX(msg.ToString(), 1, 0, 0, 0, 0);
            }
            #endregion

            // The cut is requested after every block, including the optional installment section,
            // so each copy ends with its own cut.
            ret = AcionaGuilhotina();
            return ret;
        }

        /// <summary>
        /// Centraliza um texto dentro de 50 espaços, ou 67 quando o tipo de letra for 1
        /// </summary>
        /// <param name="texto"></param>
        /// <param name="TipoLetra"></param>
        /// <returns></returns>
        private string centralizaTexto(string texto, int TipoLetra)
        {
            // Integer division centres the text on a width of 50, or 67 for TipoLetra 1, and then
            // one more space is added. "ABC" with type 2 gets (50 − 3) / 2 = 23 spaces plus 1, so
            // 24 leading spaces. Text at or beyond the width gets only the single space and is not
            // cut.
            int tamanhoLinha = 50;
            if (TipoLetra == 1)
                tamanhoLinha = 67;

            int contaEspacos = 0;
            if (texto.Length < tamanhoLinha)
                contaEspacos = (tamanhoLinha - texto.Length) / 2;

            return new string(' ', contaEspacos) + " " + texto;
        }

        #endregion

        #region Métodos Impressora
        /// <summary>
        /// Método responsável por configurar o modelo da impressora
        /// </summary>
        /// <returns></returns>
        private int ConfiguraModeloImpressora()
        {
            // Passes the fixed value 7 to the driver's configuration routine for the two Bematech
            // models. Any other model returns 0 without calling anything.
            int ret = 0;
            switch (modeloImpressora_NFCE)
            {
                case ModeloImpressora_NFCE.Bematech_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.ConfiguraModeloImpressora(7);
                    break;
                case ModeloImpressora_NFCE.Bematech_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.ConfiguraModeloImpressora(7);
                    break;
            }
            return ret;
        }

        /// <summary>
        /// Método responsável por inicializar a impressora
        /// </summary>
        /// <param name="porta"></param>
        /// <returns></returns>
        public int IniciaPorta(String porta)
        {
            // For Bematech and Epson the result is the driver's own return code. For Daruma the
            // two driver calls (a port and speed search, then a product definition of "DUAL") are
            // made, their results are not kept, and 0 is returned; the porta argument is not used.
            int ret = 0;
            switch (modeloImpressora_NFCE)
            {
                case ModeloImpressora_NFCE.Bematech_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.IniciaPorta(porta);
                    break;
                case ModeloImpressora_NFCE.Bematech_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.IniciaPorta(porta);
                    break;
                case ModeloImpressora_NFCE.Epson_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson32.IniciaPorta(porta);
                    break;
                case ModeloImpressora_NFCE.Epson_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson64.IniciaPorta(porta);
                    break;
                case ModeloImpressora_NFCE.Daruma_32:
                    Jalritor.NF_e.ImpressaoNFCe.Impressoras.Daruma32.eBuscarPortaVelocidade_DUAL_DarumaFramework();
                    Jalritor.NF_e.ImpressaoNFCe.Impressoras.Daruma32.eDefinirProduto_Daruma("DUAL");
                    break;
                case ModeloImpressora_NFCE.Daruma_64:
                    Jalritor.NF_e.ImpressaoNFCe.Impressoras.Daruma64.eBuscarPortaVelocidade_DUAL_DarumaFramework();
                    Jalritor.NF_e.ImpressaoNFCe.Impressoras.Daruma64.eDefinirProduto_Daruma("DUAL");
                    break;
            }
            return ret;

        }

        /// <summary>
        /// Método responsável por fechar a porda da Impressora
        /// </summary>
        /// <returns></returns>
        public int FechaPorta()
        {
            // Only the Bematech and Epson drivers get a close call. Daruma and the non-printer
            // models return 0 without closing anything.
            int ret = 0;
            switch (modeloImpressora_NFCE)
            {
                case ModeloImpressora_NFCE.Bematech_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.FechaPorta();
                    break;
                case ModeloImpressora_NFCE.Bematech_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.FechaPorta();
                    break;
                case ModeloImpressora_NFCE.Epson_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson32.FechaPorta();
                    break;
                case ModeloImpressora_NFCE.Epson_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson64.FechaPorta();
                    break;
            }

            return ret;
        }

        /// <summary>
        /// Método responsável por imprimir Bitmap
        /// </summary>
        /// <param name="sFileName"></param>
        /// <param name="xScale"></param>
        /// <param name="yScale"></param>
        /// <param name="iAngle"></param>
        /// <returns></returns>
        private int ImprimeBmpEspecial(string sFileName, int xScale, int yScale, int iAngle)
        {
            // Forwards the file name, scales and angle unchanged to the Bematech or Epson driver.
            // Other models return 0.
            int ret = 0;
            switch (modeloImpressora_NFCE)
            {
                case ModeloImpressora_NFCE.Bematech_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.ImprimeBmpEspecial(sFileName, xScale, yScale, iAngle);
                    break;
                case ModeloImpressora_NFCE.Bematech_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.ImprimeBmpEspecial(sFileName, xScale, yScale, iAngle);
                    break;
                case ModeloImpressora_NFCE.Epson_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson32.ImprimeBmpEspecial(sFileName, xScale, yScale, iAngle);
                    break;
                case ModeloImpressora_NFCE.Epson_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson64.ImprimeBmpEspecial(sFileName, xScale, yScale, iAngle);
                    break;
            }

            return ret;
        }

        /// <summary>
        /// Método responsável por imprimir Bitmaop
        /// </summary>
        /// <param name="sFileName"></param>
        /// <param name="iMode"></param>
        /// <returns></returns>
        private int ImprimeBitmap(string sFileName, int iMode)
        {
            // For Bematech the mode is passed to the driver. For Daruma the mode is ignored and
            // only the file name is sent. Epson models have no case here, so they return 0 and no
            // logo is printed through this method.
            int ret = 0;
            switch (modeloImpressora_NFCE)
            {
                case ModeloImpressora_NFCE.Bematech_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.ImprimeBitmap(sFileName, iMode);
                    break;
                case ModeloImpressora_NFCE.Bematech_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.ImprimeBitmap(sFileName, iMode);
                    break;
                case ModeloImpressora_NFCE.Daruma_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Daruma32.iEnviarBMP_DUAL_DarumaFramework(sFileName);
                    break;
                case ModeloImpressora_NFCE.Daruma_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Daruma64.iEnviarBMP_DUAL_DarumaFramework(sFileName);
                    break;
            }

            return ret;
        }

        /// <summary>
        /// Método responsável por imprimir o QR Code na impressora
        /// </summary>
        /// <param name="codeQr"></param>
        /// <returns></returns>
        private int ImprimeCodigoQRCode(string codeQr)
        {
            // The QR parameters are fixed values held in named locals. Only the Bematech models
            // are handled, and for them ConfiguraCodigoBarras is called with fixed arguments
            // before the QR code is printed; its return value is not checked.
            int ret = 0;
            int iTipo = 1;
            int iLarguraModulo = 4;
            int iCorrecaoErro = 0;
            int iModelo = 10;
            int iGrauSeguranca = 1;

            switch (modeloImpressora_NFCE)
            {
                case ModeloImpressora_NFCE.Bematech_32:
                    Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.ConfiguraCodigoBarras(162, 1, 2, 0, 180);
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.ImprimeCodigoQRCODE(iTipo, iLarguraModulo, iCorrecaoErro, iModelo, iGrauSeguranca, codeQr);
                    break;
                case ModeloImpressora_NFCE.Bematech_64:
                    Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.ConfiguraCodigoBarras(162, 1, 2, 0, 180);
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.ImprimeCodigoQRCODE(iTipo, iLarguraModulo, iCorrecaoErro, iModelo, iGrauSeguranca, codeQr);
                    break;
            }

            return ret;
        }
        /// <summary>
        /// Método responsável por imprimir texto na impressora
        /// </summary>
        /// <param name="texto"></param>
        /// <param name="TipoLetra"></param>
        /// <param name="italico"></param>
        /// <param name="sublinhado"></param>
        /// <param name="expandido"></param>
        /// <param name="enfatizado"></param>
        /// <returns></returns>
        public int FormataTX(string texto, int TipoLetra, int italico = 0, int sublinhado = 0, int expandido = 0, int enfatizado = 0)
        {
            // Only the Bematech models reach a driver. Other models return 0 and print nothing, so
            // FormataTX output appears only on Bematech printers.
            int ret = 0;
            switch (modeloImpressora_NFCE)
            {
                case ModeloImpressora_NFCE.Bematech_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.FormataTX(texto, TipoLetra, italico, sublinhado, expandido, enfatizado);
                    break;
                case ModeloImpressora_NFCE.Bematech_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.FormataTX(texto, TipoLetra, italico, sublinhado, expandido, enfatizado);
                    break;
            }

            return ret;
        }

        /// <summary>
        /// Imprime o texto passado
        /// </summary>
        /// <param name="texto"></param>
        /// <returns></returns>
        public int imprimeTextoTag(string texto)
        {
            // Epson models receive the tagged text through ImprimeTextoTag, and Daruma models
            // through the driver's text routine with a second argument of 0. Bematech and the
            // other models return 0 without printing.
            int ret = 0;
            switch (modeloImpressora_NFCE)
            {
                case ModeloImpressora_NFCE.Epson_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson32.ImprimeTextoTag(texto);
                    break;
                case ModeloImpressora_NFCE.Epson_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson64.ImprimeTextoTag(texto);
                    break;
                case ModeloImpressora_NFCE.Daruma_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Daruma32.iImprimirTexto_DUAL_DarumaFramework(texto, 0);
                    break;
                case ModeloImpressora_NFCE.Daruma_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Daruma64.iImprimirTexto_DUAL_DarumaFramework(texto, 0);
                    break;
            }

            return ret;
        }

        /// <summary>
        /// Aciona Guilhotina para cortar o papepl
        /// </summary>
        /// <returns></returns>
        public int AcionaGuilhotina()
        {
            // Only the Bematech models have a cut call, made with argument 0. Other models return
            // 0 without calling a driver.
            int ret = 0;
            switch (modeloImpressora_NFCE)
            {
                case ModeloImpressora_NFCE.Bematech_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.AcionaGuilhotina(0);
                    break;
                case ModeloImpressora_NFCE.Bematech_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.AcionaGuilhotina(0);
                    break;
            }
            return ret;
        }

        /// <summary>
        /// Abre gaveta da Impressora
        /// </summary>
        /// <returns></returns>
        public int AbreGaveta(ModeloImpressora_NFCE modeloImpressora)
        {
            // Reads the model argument and not the shared field, and opens and closes the port
            // around the command for Bematech and Epson. It therefore works without a prior
            // IniciaPorta call. The three fixed code points form a three-character command whose
            // length, 3, is passed to the driver along with it.
            int esc = 27;
            int comparador = 118;
            int testeHardware = 140;
            char esc2 = Convert.ToChar(esc);
            char comparador2 = Convert.ToChar(comparador);
            char testeHardware2 = Convert.ToChar(testeHardware);
            string comando = esc2.ToString() + comparador2.ToString() + testeHardware2.ToString();

            int ret = 0;
            switch (modeloImpressora)
            {
                case ModeloImpressora_NFCE.Bematech_32:
                    Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.IniciaPorta("USB");
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.ComandoTX(comando, comando.Length);
                    Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.FechaPorta();
                    break;
                case ModeloImpressora_NFCE.Bematech_64:
                    Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.IniciaPorta("USB");
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.ComandoTX(comando, comando.Length);
                    Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.FechaPorta();
                    break;
                case ModeloImpressora_NFCE.Epson_32:
                case ModeloImpressora_NFCE.Epson_64:
                    // A fixed four-byte sequence is sent as given to whichever Epson driver
                    // matches the model. Daruma models use the driver's own drawer routine and
                    // make no port calls here.
                    byte[] mySequence = new byte[4] { 27, 0, 25, 250 };
                    if (modeloImpressora == ModeloImpressora_NFCE.Epson_32)
                    {
                        Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson32.IniciaPorta("USB");
                        ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson32.ComandoTX(mySequence, mySequence.Length);
                        Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson32.FechaPorta();
                    }
                    else
                    {
                        Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson64.IniciaPorta("USB");
                        ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson64.ComandoTX(mySequence, mySequence.Length);
                        Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson64.FechaPorta();
                    }
                    break;
                case ModeloImpressora_NFCE.Daruma_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Daruma32.iAcionarGaveta_DUAL_DarumaFramework();
                    break;
                case ModeloImpressora_NFCE.Daruma_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Daruma64.iAcionarGaveta_DUAL_DarumaFramework();
                    break;
            }

            return ret;
        }

        /// <summary>
        /// Verifica Status de papel
        /// </summary>
        /// <returns></returns>
        public string StatusPapel(ModeloImpressora_NFCE modeloImpressora)
        {
            // Reads the status from the driver of the model passed in, without opening or closing
            // the port here. The values 5, 32 and 9 are checked for exact equality and each maps
            // to a warning. Any other value, including the 0 returned for Daruma and the
            // non-printer models, gives an empty string.
            int ret = 0;
            switch (modeloImpressora)
            {
                case ModeloImpressora_NFCE.Bematech_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2032.Le_Status();
                    break;
                case ModeloImpressora_NFCE.Bematech_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.MP2064.Le_Status();
                    break;
                case ModeloImpressora_NFCE.Epson_32:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson32.Le_Status();
                    break;
                case ModeloImpressora_NFCE.Epson_64:
                    ret = Jalritor.NF_e.ImpressaoNFCe.Impressoras.Epson64.Le_Status();
                    break;
            }
            if (ret == 5)
                return "Atenção: Impressora com pouco papapel! Verifique.";
            else if (ret == 32)
                return "Atenção: Impressora sem papel! Verifique.";
            else if (ret == 9)
                return "Atenção: Tampa da impressora aberta! Verifique.";
            else
                return string.Empty;
        }
        #endregion
    }
}
