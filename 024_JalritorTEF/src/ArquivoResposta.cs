/*
 * Turns a TEF response file into a RetornoTransacao. LerArquivo reads the file named at
 * construction one line at a time. It picks a field by the line's first three characters and
 * stores the content that ArquivoHelper returns for that line. The TEF type chosen at construction
 * changes how some fields are read: Sitef lines carry a sub-index that drives card brand,
 * installment and receipt-way handling, and Linx 803-000 lines are read at fixed columns. Some
 * fields depend on lines read earlier, so the order of lines in the file matters, for example
 * 028-001 before 029 and 011 before 731.
 */
using Evvavex.Util;
using Jalritor.TEF.UtilTEF;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using static Jalritor.TEF.Enumerados;

namespace Jalritor.TEF
{
    class ArquivoResposta
    {
        /// <summary>
        /// The path and TEF type are fixed by the constructor. The type decides which Sitef-only
        /// and Linx-only branches LerArquivo takes.
        /// </summary>
        string PathArquivoResposta = string.Empty;
        TipoTEF TipoTEF = TipoTEF.Outros;
        public ArquivoResposta(string pathArquivoResposta, TipoTEF tipoTEF)
        {
            PathArquivoResposta = pathArquivoResposta;
            TipoTEF = tipoTEF;
        }

        /// <summary>
        /// Returns a RetornoTransacao filled only with the fields whose codes appear in the file.
        /// Codes that are not listed are ignored. When a code repeats, a scalar field keeps the
        /// last value read, while receipt fields append one line each time.
        /// </summary>
        public Entidades.RetornoTransacao LerArquivo()
        {
            Entidades.RetornoTransacao retornoTransacao = new Entidades.RetornoTransacao();
            string conteudoLinha;

            // Holds the customer/establishment boundaries taken from a Sitef 028-001 line. A 029
            // line read later uses them to choose a receipt, so 029 lines seen before it all go to
            // the single way.
            List<int> TamanhosVias = new List<int>();
            // Set by an 018 line so that a later Sitef 019-001 line does not replace the
            // installment count and card type.
            bool quantidadeParcelasInformado = false;
            // Set by an 011 line so that 731 lines read after it cannot override the card type. A
            // 731 line read before the 011 line still applies until 011 replaces it.
            bool informouTipoCartao = false;

            StreamReader reader = new StreamReader(PathArquivoResposta);
            while ((conteudoLinha = reader.ReadLine()) != null)
            {
                // Skipping lines shorter than three characters keeps every Substring(0, 3) below
                // in range.
                if (string.IsNullOrWhiteSpace(conteudoLinha) || conteudoLinha.Length < 3) continue;

                if (conteudoLinha.Substring(0, 3).Equals("000")) retornoTransacao.Comando = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("001")) retornoTransacao.Identificacao = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("002")) retornoTransacao.DocumentoFiscal = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("003")) retornoTransacao.ValorTotal = ArquivoHelper.RetornaConteudoLinhaValor(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("004")) retornoTransacao.Moeda = ConversorHelper.Int(ArquivoHelper.RetornaConteudoLinha(conteudoLinha));
                else if (conteudoLinha.Substring(0, 3).Equals("006")) retornoTransacao.EntidadeCliente = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("007")) retornoTransacao.IdentificadorCliente = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("009")) retornoTransacao.Status = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("010"))
                {
                    // Outside Sitef every 010 line overwrites RedeArquirente. Under Sitef only the
                    // first 010 line sets it, unless a later 010-001 line replaces it.
                    if (TipoTEF != TipoTEF.Sitef || string.IsNullOrEmpty(retornoTransacao.RedeArquirente))
                        retornoTransacao.RedeArquirente = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);

                    if (TipoTEF == TipoTEF.Sitef)
                    {
                        // For Sitef the 010 field has sub-indices; the generic assignment above
                        // stores the value as RedeArquirente only while it is still empty.
                        if (conteudoLinha.Contains("010-000"))
                        {
                            // A 010-000 value of "PIX" becomes the brand code. A following 010-003
                            // line then keeps it and, because 'P' is not '0', marks the card as
                            // Debito.
                            if (ArquivoHelper.RetornaConteudoLinha(conteudoLinha).Equals("PIX"))
                                retornoTransacao.CodBandeiraCartaoSitef = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                        }
                        else if (conteudoLinha.Contains("010-001"))
                        {
                            retornoTransacao.RedeArquirente = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                        }
                        else if (conteudoLinha.Contains("010-003"))
                        {
                            if (string.IsNullOrEmpty(retornoTransacao.CodBandeiraCartaoSitef))
                                retornoTransacao.CodBandeiraCartaoSitef = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);

                            // The card type is taken from the first character of the brand code.
                            // For example, "00031" gives Credito and "20001" gives Debito.
                            if (retornoTransacao.CodBandeiraCartaoSitef[0] != '0')
                            {
                                retornoTransacao.TipoCartao = TipoCartao.Debito;
                            }
                            else
                            {
                                retornoTransacao.TipoCartao = TipoCartao.Credito;
                            }
                        }
                    }
                }
                else if (conteudoLinha.Substring(0, 3).Equals("011"))
                {
                    informouTipoCartao = true;
                    string tipoCartao = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                    // Codes not listed here leave TipoCartao as it was, including any value set by
                    // an earlier 010-003 or 018 line.
                    switch (tipoCartao)
                    {
                        case "10":
                        case "11":
                        case "12":
                            retornoTransacao.TipoCartao = TipoCartao.Credito;
                            break;
                        case "20":
                        case "21":
                        case "22":
                        case "24":
                        case "40":
                        case "51":
                            retornoTransacao.TipoCartao = TipoCartao.Debito;
                            break;
                        case "60":
                            retornoTransacao.TipoCartao = TipoCartao.Voucher;
                            break;
                    }
                }
                else if (conteudoLinha.Substring(0, 3).Equals("012")) retornoTransacao.NSUCartao = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("013")) retornoTransacao.IDTransacaoCartao = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("018"))
                {
                    // Under Sitef, an installment line forces Credito even when an earlier 010-003
                    // line set Debito.
                    if (TipoTEF == TipoTEF.Sitef)
                    {
                        retornoTransacao.TipoCartao = TipoCartao.Credito;
                    }

                    retornoTransacao.QuantidadeParcelas = ConversorHelper.Int(ArquivoHelper.RetornaConteudoLinha(conteudoLinha));
                    quantidadeParcelasInformado = true;
                    //hard coded
                    if (retornoTransacao.RedeArquirente.Contains("SHIPAY") && ConversorHelper.Int(ArquivoHelper.RetornaConteudoLinha(conteudoLinha)) == 0)
                        retornoTransacao.QuantidadeParcelas = 1;
                }
                else if (conteudoLinha.StartsWith("019-001"))
                {
                    // When no 018 line has been read yet, Sitef treats 019-001 as a
                    // single-installment credit sale. An 018 line read later still overwrites the
                    // installment count.
                    if (TipoTEF == TipoTEF.Sitef && !quantidadeParcelasInformado)
                    {
                        retornoTransacao.TipoCartao = TipoCartao.Credito;
                        retornoTransacao.QuantidadeParcelas = 1;
                    }

                }
                else if (conteudoLinha.Substring(0, 3).Equals("022")) retornoTransacao.DataTransacao = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("023")) retornoTransacao.HoraTransacao = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("027")) retornoTransacao.CodigoFinalizacaoTransacaoCartao = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("028"))
                {
                    if (TipoTEF == TipoTEF.Sitef)
                    {
                        // Characters 4 to 6 hold the Sitef sub-index. 028-000 gives the total line
                        // count of the single way.
                        if (conteudoLinha.Substring(4, 3).Equals("000")) retornoTransacao.TamanhoViaUnica = ConversorHelper.Int(ArquivoHelper.RetornaConteudoLinha(conteudoLinha));
                        else if (conteudoLinha.Substring(4, 3).Equals("001"))
                        {
                            // The content is a colon-separated list of cumulative line counts.
                            // "20:45" gives a customer way of 20 lines and an establishment way of
                            // 45 - 20 = 25 lines.
                            TamanhosVias = ArquivoHelper.RetornaConteudoLinha(conteudoLinha).Split(':').Select(int.Parse).ToList();

                            if (TamanhosVias.Count() > 0)
                            {
                                retornoTransacao.TamanhoViaCliente = TamanhosVias[0];

                                // With a single count such as "20", the establishment size is what
                                // remains of the single way. A 028-000 value of 45 gives 25. If
                                // 028-000 was not read earlier, the subtraction starts from
                                // whatever TamanhoViaUnica holds at that point.
                                if (TamanhosVias.Count() == 1)
                                    retornoTransacao.TamanhoViaEstabelecimento = retornoTransacao.TamanhoViaUnica - TamanhosVias[0];
                                else
                                    retornoTransacao.TamanhoViaEstabelecimento = TamanhosVias[1] - TamanhosVias[0];
                            }
                        }
                    }
                    else
                        retornoTransacao.TamanhoViaUnica = ConversorHelper.Int(ArquivoHelper.RetornaConteudoLinha(conteudoLinha));
                }
                else if (conteudoLinha.Substring(0, 3).Equals("029"))
                {
                    if (TipoTEF == TipoTEF.Sitef)
                    {
                        if (TamanhosVias.Count > 0)
                        {
                            if (ConversorHelper.Int(conteudoLinha.Substring(4, 3)) <= TamanhosVias[0])
                                retornoTransacao.ComprovanteCliente.AppendLine(ArquivoHelper.RetornaConteudoLinha(conteudoLinha).Replace("\"", ""));
                            else
                            {
                                if (ConversorHelper.Int(conteudoLinha.Substring(4, 3)) <= TamanhosVias[0] + retornoTransacao.TamanhoViaEstabelecimento)
                                    retornoTransacao.ComprovanteEstabelecimento.AppendLine(ArquivoHelper.RetornaConteudoLinha(conteudoLinha).Replace("\"", ""));
                            }
                        }
                        else
                            retornoTransacao.ComprovanteViaUnica.AppendLine(ArquivoHelper.RetornaConteudoLinha(conteudoLinha).Replace("\"", ""));
                    }
                    else
                        retornoTransacao.ComprovanteViaUnica.AppendLine(ArquivoHelper.RetornaConteudoLinha(conteudoLinha).Replace("\"", ""));
                }
                else if (conteudoLinha.Substring(0, 3).Equals("030")) retornoTransacao.MensagemOperador = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("040")) retornoTransacao.NomeCartaoAdministradora = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                else if (conteudoLinha.Substring(0, 3).Equals("710")) retornoTransacao.TamanhoCupomReduzido = ConversorHelper.Int(ArquivoHelper.RetornaConteudoLinha(conteudoLinha));
                else if (conteudoLinha.Substring(0, 3).Equals("711")) retornoTransacao.ComprovanteReduzido.AppendLine(ArquivoHelper.RetornaConteudoLinha(conteudoLinha).Replace("\"", ""));
                else if (conteudoLinha.Substring(0, 3).Equals("712")) retornoTransacao.TamanhoViaCliente = ConversorHelper.Int(ArquivoHelper.RetornaConteudoLinha(conteudoLinha));
                else if (conteudoLinha.Substring(0, 3).Equals("713")) retornoTransacao.ComprovanteCliente.AppendLine(ArquivoHelper.RetornaConteudoLinha(conteudoLinha).Replace("\"", ""));
                else if (conteudoLinha.Substring(0, 3).Equals("714")) retornoTransacao.TamanhoViaEstabelecimento = ConversorHelper.Int(ArquivoHelper.RetornaConteudoLinha(conteudoLinha));
                else if (conteudoLinha.Substring(0, 3).Equals("715")) retornoTransacao.ComprovanteEstabelecimento.AppendLine(ArquivoHelper.RetornaConteudoLinha(conteudoLinha).Replace("\"", ""));
                else if (conteudoLinha.Substring(0, 3).Equals("729"))
                {
                    // Only the value "1" means no confirmation is needed. Any other value,
                    // including an empty one, requires confirmation.
                    if (ArquivoHelper.RetornaConteudoLinha(conteudoLinha) == "1") retornoTransacao.StatusConfirmacao = StatusConfirmacao.NaoRequerConfimarcao;
                    else retornoTransacao.StatusConfirmacao = StatusConfirmacao.RequerConfirmacao;
                }
                else if (!informouTipoCartao && conteudoLinha.Substring(0, 3).Equals("731"))
                {
                    string tipoCartao = ArquivoHelper.RetornaConteudoLinha(conteudoLinha);
                    switch (tipoCartao)
                    {
                        // "0" and codes that are not listed keep the card type already set.
                        case "0": break;
                        case "1":
                            retornoTransacao.TipoCartao = TipoCartao.Credito;
                            break;
                        case "2":
                            retornoTransacao.TipoCartao = TipoCartao.Debito;
                            break;
                        case "3":
                            retornoTransacao.TipoCartao = TipoCartao.Voucher;
                            break;
                    }
                }
                else if (conteudoLinha.Substring(0, 3).Equals("737"))
                {
                    // ViasComprovante later decides in Impressao.MontarImpresao which receipt ways
                    // are built.
                    retornoTransacao.ViasComprovante = ConversorHelper.Int(ArquivoHelper.RetornaConteudoLinha(conteudoLinha));
                }

                //Confirmação na GERECIADORA PADRÃO
                //Mensagem: OPERACAO AUTORIZADA (803-000 = 0)
                //Bandeira: VISA DEBITO (CDB) (SEMPRE zero = 803-081 = 0) (803-084 = VISA)
                if (conteudoLinha.StartsWith("803-000"))
                {
                    // Linx lines are read at fixed columns. Characters 84 to 87 hold the brand
                    // code and characters 20 to 22 hold CCR (credit) or CDB (debit). Any other
                    // value leaves the card type unchanged.
                    if (TipoTEF == TipoTEF.Linx)
                    {
                        string cod = conteudoLinha.Substring(84, 4);
                        retornoTransacao.CodBandeiraCartaoLinx = cod;

                        string bandeira = conteudoLinha.Substring(20, 3);
                        if (bandeira.Equals("CCR"))
                            retornoTransacao.TipoCartao = TipoCartao.Credito;
                        else if (bandeira.Equals("CDB"))
                            retornoTransacao.TipoCartao = TipoCartao.Debito;
                    }
                }
            }
            // The file is closed only once the whole file has been read.
            reader.Close();

            return retornoTransacao;
        }
    }
}
